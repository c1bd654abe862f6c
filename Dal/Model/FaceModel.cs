namespace Model
{
    /// <summary>A face template; same shape as FPVer9Model.</summary>
    public class FaceModel : FPVer9Model
    {
        public FaceModel()
        {
            Version = "Face";
        }
    }
}
