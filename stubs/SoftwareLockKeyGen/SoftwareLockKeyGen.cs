// Stands in for SoftwareLockKeyGen, the licence key generator the web application asks for the
// access key of its serial (App_Reg). The generator is not here, so no real key can be made: each
// call gives a fresh random value that no typed entry can match, and the licence stays in force.
using System;

public class SoftwareLockKeyGen
{
    public string GetAccessKey(string serial, long seed)
    {
        return Guid.NewGuid().ToString("N").ToUpperInvariant();
    }
}
