/*
 * Maps one JSON object onto sixteen string properties through data contract serialization, with
 * each DataMember Name giving the exact key that is read or written. Every value stays a string,
 * so numbers and times arrive unparsed and any conversion is left to the caller.
 */
using System;
using System.Runtime.Serialization;


namespace RenveTec
{
    // Data Contract to general Google json
    [DataContract]
    public class GoogleData
    {
        /// <summary>
        /// Key matching is case-sensitive, and a key missing from the input leaves its property
        /// null instead of failing deserialization.
        /// </summary>
        [DataMember(Name = "id")]
        public String id { get; set; }
        [DataMember(Name = "t")]
        public String t { get; set; }
        [DataMember(Name = "e")]
        public String e { get; set; }
        [DataMember(Name = "l")]
        public String l { get; set; }
        [DataMember(Name = "l_fix")]
        public String l_fix { get; set; }
        [DataMember(Name = "l_cur")]
        public String l_cur { get; set; }
        [DataMember(Name = "s")]
        public String s { get; set; }
        [DataMember(Name = "ltt")]
        public String ltt { get; set; }
        [DataMember(Name = "lt")]
        public String lt { get; set; }
        [DataMember(Name = "lt_dts")]
        public String lt_dts { get; set; }
        [DataMember(Name = "c")]
        public String c { get; set; }
        [DataMember(Name = "c_fix")]
        public String c_fix { get; set; }
        [DataMember(Name = "cp")]
        public String cp { get; set; }
        [DataMember(Name = "cp_fix")]
        public String cp_fix { get; set; }
        [DataMember(Name = "ccol")]
        public String ccol { get; set; }
        [DataMember(Name = "pcls_fix")]
        public String pcls_fix { get; set; }
    }
}
