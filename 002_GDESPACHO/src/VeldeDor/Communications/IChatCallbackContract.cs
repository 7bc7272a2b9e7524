namespace VeldeDor.Communications
{
    /// <summary>
    /// The callback contract of IChatService, through which the server reaches its connected clients.
    /// </summary>
    public interface IChatCallbackContract
    {
    }
}
