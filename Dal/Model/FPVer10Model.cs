namespace Model
{
    /// <summary>A fingerprint template of algorithm 10; same shape as FPVer9Model.</summary>
    public class FPVer10Model : FPVer9Model
    {
        public FPVer10Model()
        {
            Version = "FPVer10";
        }
    }
}
