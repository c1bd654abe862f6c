/*
 * Face row for a user Pin; Size and Reserved are ints while Fid, Valid, Tmp and Ver stay text.
 */
using System;

namespace Model
{
    public class TmpFaceModel
    {
        public int ID { get; set; }
        public string Pin { get; set; }
        public string Fid { get; set; }
        public int Size { get; set; }
        public string Valid { get; set; }
        public string Tmp { get; set; }
        public string Ver { get; set; }
        public int Reserved { get; set; }
    }
}
