/*
 * Contract for a server that identifies each connected client by a Guid, raises events on connect,
 * disconnect and each received message, and sends messages to one, several or all clients.
 */
using System;
using System.Threading.Tasks;
using SybeTia.Arauto.SharedLib;

namespace SybeTia.Arauto.Client.Passavante
{
    public interface IPassavanteServer
    {
        event Func<Guid, ArautoMessage, Task>? MessageReceived;
        event Func<Guid, Task>? OnNewClientConnected;
        event Func<Guid, Task>? OnClientDisconnected;

        Task BroadcastMessageAsync(ArautoMessage message);
        Task SendMessageToInstanceAsync(Guid instanceId, ArautoMessage message);
        Task SendMessageToInstancesAsync(Guid[] InstanceIds, ArautoMessage message);
    }
}
