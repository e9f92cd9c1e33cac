namespace GKDLibCS
{
    /// <summary>A keycard reader/coder unit.</summary>
    public abstract class BLLDevice
    {
    }
}
