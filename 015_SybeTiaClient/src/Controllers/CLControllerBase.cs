/*
 * Base class for controllers that holds one MCClient, assigned only in its constructor.
 */
namespace SybeTia.Client.Controllers
{
    internal class CLControllerBase
    {
        public MCClient MCClient { get; private set; }
        public CLControllerBase(MCClient mcClient)
        {
            MCClient = mcClient;
        }
    }
}
