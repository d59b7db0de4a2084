/*
 * Handles UI requests by launching an external app for inner-view requests, passing the request's
 * base URL. Failures are logged as errors rather than rethrown, and both async methods return a
 * fresh empty object.
 */
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CCLib.Models;
using SybeTia.CLib.Const;
using SybeTia.CLib.Models;
using System;
using System.Threading.Tasks;

namespace SybeTia.UserInterface
{
    public class MCUserInterface : IMCUserInterface
    {
        public IMCBridge BRIDGE { get; set; }

        public async Task<dynamic> Connect(IMCBridge root)
        {
            this.BRIDGE = root;

            return new object();
        }

        public async Task<dynamic> Request(MCUserInterfaceRequest requestData)
        {
            try
            {
                RequestUserInterface(requestData);
            }
            catch (Exception ex)
            {
                // The log goes through UIRoute.MainInstance's bridge, not this instance's BRIDGE,
                // so that route and its CLIENT must already be set up.
                await (UIRoute.MainInstance.BRIDGE.CLIENT.Request(new MCClientRequest()
                {
                    Type = MCClientRequestType_e.LOG,
                    Body = new Log()
                    {
                        Name = "MCUI-NOTIFICATIONCONTROLLER-LOAD",
                        Category = LogCategory_e.ERROR,
                        Value = ex.ToString(),
                    },
                }));
            }

            return new object();
        }

        private object RequestUserInterface(MCUserInterfaceRequest requestData)
        {
            if (requestData.Type == MCUserInterfaceRequestType_e.OPEN_APP_INNER_VIEW)
            {
                // If Body is some other type, the `as` cast yields null and the request is
                // skipped; other request types are also ignored.
                OpenAppInnerViewWindowRequest request = requestData.Body as OpenAppInnerViewWindowRequest;
                if (request != null)
                {
                    // The base URL is the only argument given to the app.
                    ExeManager.ExecuteAppByName("AppInnerView", new string[] { request.BaseUrl });
                }
            }
            
            return new();
        }

    }
}
