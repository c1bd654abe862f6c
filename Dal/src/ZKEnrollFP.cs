/*
 * Holds one fingerprint enrollment record: integer date and time, with the user and fingerprint
 * fields as strings.
 */
namespace Dal
{
    public struct ZKEnrollFP
    {
        /// <summary>
        /// A default instance leaves these 0 and the strings null.
        /// </summary>
        public int LogDate;
        public int logtime;
        public string User_IDEnrollFingerPrintID;
        public string EnrollFingerPrintNum1_FP_ID;
        public string EnrollFingerPrintNum2_FP_Size;
        public string EnrollFingerPrintNum3_FP_Valid;
        public string EnrollFingerPrintNum4_FP_Template;
    }
}
