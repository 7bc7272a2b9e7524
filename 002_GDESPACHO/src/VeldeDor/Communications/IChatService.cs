using System.Linq;
using System.ServiceModel;

namespace VeldeDor.Communications
{
    /// <summary>
    /// The binding must support sessions. The session identifies the caller, which is why
    /// Disconnect takes no user. The callback contract lets the server push messages to connected
    /// clients.
    /// </summary>
    [ServiceContract(SessionMode = SessionMode.Required,
   CallbackContract = typeof(IChatCallbackContract))]
    public interface IChatService
    {
        /// <summary>
        /// Occurs when the user attempts to connect to the chat server.
        /// </summary>
        /// <param name="user">The user trying to connect.</param>
        [OperationContract(IsOneWay = true)]
        void Connect(string user);

        /// <summary>
        /// Occurs when the user disconnects from the chat server.
        /// </summary>
        [OperationContract(IsOneWay = true)]
        void Disconnect();

        /// <summary>
        /// Occurs when the user sends a broadcast message to all the users in the chat channel.
        /// </summary>
        /// <param name="fromUser">The user initiating the broadcast.</param>
        /// <param name="message">The message to send.</param>
        [OperationContract(IsOneWay = true)]
        void Broadcast(string fromUser, string message);

        /// <summary>
        /// Occurs when the user wants to send a private message to another user in the chat channel.
        /// </summary>
        /// <param name="fromUser">The user initiating the whisper.</param>
        /// <param name="toUser">The user who will receive the message.</param>
        /// <param name="message">The message to send.</param>
        [OperationContract(IsOneWay = true)]
        void Whisper(string fromUser, string toUser, string message);

        /// <summary>
        /// Like the other operations this is one-way, so the client gets no reply and no fault from
        /// the service's handling.
        /// </summary>
        [OperationContract(IsOneWay = true)]
        void KeepAlive(string user);
    }
}
