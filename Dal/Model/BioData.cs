/*
 * One BioData row for a PIN on the device named by DevSN. Valid, MajorVer and MinorVer are ints,
 * while No, Duress, Type, Format and TmpStr stay text.
 */
using System;

namespace Model
{
    public class BioData
    {
        public int ID { get; set; }
        public string PIN { get; set; }
        public string No { get; set; }
        public int Index { get; set; }
        public int Valid { get; set; }
        public string Duress { get; set; }
        public string Type { get; set; }
        public int MajorVer { get; set; }
        public int MinorVer { get; set; }
        public string Format { get; set; }
        public string TmpStr { get; set; }
        public string DevSN { get; set; }
    }
}
