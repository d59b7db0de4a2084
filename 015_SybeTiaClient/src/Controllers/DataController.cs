/*
 * Routes UI section requests to MCClient fetch calls and sends version messages over the
 * Passavante channel. Load fetches the section list, and GetSectionInformation maps each
 * Sections_e value to one MCClient fetch. The Settings section runs a version query and a locale
 * query at the same time. SendSectionInformation only passes issue creation through for Support.
 * UpdateNow and CheckForUpdates build ArautoMessage events for the version service; only UpdateNow
 * catches and logs its own failures.
 */
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CCLib.Const;
using SybeTia.CLib.Models;
using SybeTia.CLib.Const;
using SybeTia.Arauto.SharedLib;
using SybeTia.Arauto.Passavante.Client;
using SybeTia.CCLib.Models;

namespace SybeTia.Client.Controllers
{
    internal class DataController : IMCClient_DataController
    {
        /// <summary>
        /// Exposes the same MCClient instance as RefMCClient, typed as the interface.
        /// </summary>
        public IMCClient MCClient { get => RefMCClient; }

        MCClient RefMCClient { get; set; }
        public DataController(MCClient mcClient)
        {
            RefMCClient = mcClient;
        }

        /// <summary>
        /// Returns GetSections' task without awaiting it, so its bool result and any fault reach
        /// the caller unchanged.
        /// </summary>
        public Task<bool> Load()
        {
            return RefMCClient.GetSections();
        }

        public async Task GetSectionInformation(Sections_e targetSection)
        {
            // A section value with no matching case does nothing and completes at once.
            switch (targetSection)
            {
                case Sections_e.Licenses:
                    await RefMCClient.GetLicenses();
                    break;
                case Sections_e.Webinars:
                    await RefMCClient.GetWebinars();
                    break;
                case Sections_e.Training:
                    await RefMCClient.GetTrainings();
                    break;
                case Sections_e.Blog:
                    await RefMCClient.GetBlog();
                    break;
                case Sections_e.Solutions:
                    await RefMCClient.GetSolutions();
                    break;
                case Sections_e.Tools:
                    await RefMCClient.GetTools();
                    break;
                case Sections_e.Support:
                    await RefMCClient.GetIssues();
                    break;
                case Sections_e.Settings:
                    // Both tasks start before WhenAll awaits them, so they run at the same time.
                    // Their bool results are discarded, but a fault in either surfaces here. The
                    // version filter holds one type, the UpdateType value read through RegManager.
                    await Task.WhenAll(new Task<bool>[]
                    {
                        RefMCClient.GetAllVersions(new GetVersionRequestFilter
                        {   FilterTypes = [RegManager.GetPropValue<MCVersionType_e>(MCRegKey_e.UpdateType)]
                        }),
                        RefMCClient.GetLocales()
                    });
                    break;
            }
        }

        public async Task SendSectionInformation(Sections_e targetSection, object? DataToSend = null)
        {
            // Other sections, a null payload or any other payload type are ignored without error.
            if(targetSection == Sections_e.Support && DataToSend is MCIssueCreateRequest)
            {
                MCIssueCreateRequest data = (MCIssueCreateRequest)DataToSend;
                await RefMCClient.CreateIssue(data.requestedIssue);
            }
        }

        public async Task UpdateNow(int versionType)
        {
            // Any failure while building or sending is written as an Error log and not rethrown,
            // so the caller always sees completion.
            try
            {
                var req = new ArautoMessage()
                {
                    EventName = "version:updatenow",
                    SenderName = "DataController"
                };

                // The payload is an anonymous object with a single versionType property.
                req.SetContent(new { versionType });
                await RefMCClient.Passavante.SendMessageAsync(req);
            }
            catch (Exception ex)
            {
                await RefMCClient.Logger.RegisterNewLog(new CLib.Models.Log()
                {
                    Category = LogCategory_e.Error,
                    Name = "MCC-DATACONTROLLER-UPDATENOW",
                    Value = ex.ToString()
                });
            }
        }

        /// <summary>
        /// Unlike UpdateNow, this sets no SenderName and has no try/catch, so send failures reach
        /// the caller.
        /// </summary>
        public async Task CheckForUpdates()
        {
            ArautoMessage req = new ArautoMessage()
            {
                EventName = "version:checkForUpdates"
            };

            // Uses the same single-type filter as the Settings version query, so the check covers
            // the same configured update type.
            req.SetContent(new GetVersionRequestFilter
            {
                FilterTypes = [RegManager.GetPropValue<MCVersionType_e>(MCRegKey_e.UpdateType)]
            });

            await RefMCClient.Passavante.SendMessageAsync(req);
        }
    }
}
