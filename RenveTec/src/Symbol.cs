namespace RenveTec
{
    // Structures used, one using both exchanges RIC
    internal struct Symbol
    {
        /// <summary>
        /// The same instrument's symbol as each of the two feeds spells it.
        /// </summary>
        public string yahoo_symbol;
        public string google_symbol;
    }
}
