using SybeTia.Arauto.Passavante.Client;
using SybeTia.Arauto.SharedLib;
using SybeTia.CCLib;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CCLib.Services;
using SybeTia.CCLib.Models;
using SybeTia.CCLib.Storage;
using SybeTia.Client.Controllers;
using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SybeTia.CLib.Models;
using Newtonsoft.Json;
using System.Collections.Generic;
using System.Threading.Tasks;

namespace SybeTia.Client
{
    public class MCClient : IMCClient
    {
        private readonly MCLogger _Logger;
        private readonly AuthController _AuthController;
        private readonly DataController _DataController;
        private ExecutionController _ExecutionController;
        internal readonly PassavanteClient Passavante;

        public bool IsLoaded;

        public IMCClient_DataController DataController { get { return _DataController; } }

        public IMCClient_AuthController AuthController { get { return _AuthController; } }

        public IMCClient_ExecuterController ExecuterController { get { return _ExecutionController; } }

        public IMCLogger Logger { get { return _Logger; } }
        int logAttempt = 2;
        public MCClient()
        {
            this._AuthController = new AuthController(this);
            this._DataController = new DataController(this);
            this._Logger = new MCLogger(this);
            Passavante = new PassavanteClient(null);
        }

        private readonly SWCreator? _SWCreator;

        /// <summary>
        /// The stand-alone app's client, which gets its CAD session from the creator.
        /// </summary>
        public MCClient(SWCreator swCreator) : this()
        {
            _SWCreator = swCreator;
        }

        /// <summary>
        /// Attaches to or starts the CAD application off the caller's thread; false when there is none.
        /// </summary>
        public Task<bool> LoadOption() => Task.Run(() =>
        {
            try { return _SWCreator?.GetOrCreateSWInstance() != null; }
            catch (Exception) { return false; }
        });

        /// <summary>
        /// Connects as the stand-alone app, then loads the interface's views.
        /// </summary>
        public async Task<bool> Load(IMCUserInterface userInterface)
        {
            bool connected = await Connect(MCAppInstanceType_e.StandAlone);
            await userInterface.Connect();
            return connected;
        }

        public async Task<bool> Connect(MCAppInstanceType_e connType)
        {
            // No interrumpir si esta siendo usado como aplicación independiente (StandAlone)
            if (connType != MCAppInstanceType_e.StandAlone)
            {
                // Si la instancia de solidworks es nulla, salir
                if (MCContext.APPINSTANCE?.SWInstance == null)
                    return false;
            }

            try
            {
                // Set connection type
                CGenerals.CurrentBridgeType = connType;

                // Update status
                await UpdateConnectionStatus("Initializing connection to SybeTia service...");

                // Try to connect to MCService with multiple attempts
                bool serviceConnected = await ConnectToMCServiceAsync();

                if (!serviceConnected)
                {
                    await UpdateConnectionStatus("Failed to establish connection to SybeTia service.");
                    await SendLog(new CLib.Models.Log()
                    {
                        Name = "MCC-CONNECT-PASSAVANTE",
                        Category = CLib.Const.LogCategory_e.Error,
                        Value = "Failed to connect to MCService after multiple attempts"
                    });
                    return false;
                }

                // Cargar datos
                await UpdateConnectionStatus("Loading client data...");
                LocalesManager.LoadLocales(null);

                // Construir archivo logging
                _Logger.ContructLoggingFile();

                // Connect to auth
                await UpdateConnectionStatus("Authenticating...");
                await _AuthController.LogIn();

                // Load Controller
                await UpdateConnectionStatus("Loading controllers...");
                await _DataController.Load();

                // Load executer in the solidworks add-in and the stand-alone app
                if (connType == MCAppInstanceType_e.SldWorksAddin || connType == MCAppInstanceType_e.StandAlone)
                {
                    await UpdateConnectionStatus("Initializing Automations controller...");
                    _ExecutionController = new ExecutionController(this);
                    await _ExecutionController.Load(new List<Tool>());
                }

                await UpdateConnectionStatus("Connection established successfully!\nWaiting for loading information...");
                return true;
            }
            catch (Exception ex)
            {
                await UpdateConnectionStatus($"Connection error occurred.");
                await SendLog(new CLib.Models.Log()
                {
                    Name = "MCC-CONNECT",
                    Category = CLib.Const.LogCategory_e.Error,
                    Value = ex.ToString()
                });
                return false;
            }
        }

        private async Task<bool> ConnectToMCServiceAsync()
        {
            const int maxAttempts = 3;

            int currentAttempt = 0;

            while (currentAttempt < maxAttempts)
            {
                currentAttempt++;

                try
                {
                    await UpdateConnectionStatus($"Attempting to connect to SybeTia service... (Attempt {currentAttempt}/{maxAttempts})");

                    // Check if service is running first
                    await UpdateConnectionStatus("Checking service availability...");
                    bool serviceReady = await Passavante.TryConnectToNamedPipeAsync();
                    if (!serviceReady)
                    {
                        await UpdateConnectionStatus("SybeTia service is not running.");
                        await Task.Delay(500);
                        // Verificar que el servicio este instalado
                        string sPath = ExeManager.GetServicePath();
                        bool isServiceExists = File.Exists(string.IsNullOrEmpty(sPath) ? string.Empty : Path.Combine(sPath, "SybeTia.Service.exe")) ? true : false;
                        // Si el servicio si existe, debe haberse caído
                        // Mandar a abrirlo
                        if (isServiceExists)
                        {
                            await UpdateConnectionStatus("Starting SybeTia service...");
                            ExeManager.ExecuteAppByName("Service");
                            await Task.Delay(3000);
                        }
                        else
                        {
                            await UpdateConnectionStatus("ERROR: SybeTia service is not installed.");
                            await Task.Delay(2000);
                        }
                    }

                    // Wait for connection to be established
                    await UpdateConnectionStatus("Waiting for SybeTia service connection...");
                    bool connectionSucceeded = false;
                    int connectionAttempts = 0;
                    const int maxConnectionAttempts = 20; // Reasonable timeout for service connection

                    while (!connectionSucceeded && connectionAttempts < maxConnectionAttempts)
                    {
                        connectionAttempts++;

                        if (await Passavante.TryConnectToNamedPipeAsync())
                        {
                            await UpdateConnectionStatus($"Service detected. Establishing connection... (Attempt {connectionAttempts})");

                            // Attempt to load Passavante service
                            LoadPassavante();

                            // Give some time for the connection handshake to complete
                            await Task.Delay(1000);

                            // Verify if we're actually connected
                            if (Passavante.IsStarted)
                            {
                                connectionSucceeded = true;
                                await UpdateConnectionStatus("Successfully connected to SybeTia service!");
                            }
                            else
                            {
                                await UpdateConnectionStatus($"Connection in progress... (Attempt {connectionAttempts}/{maxConnectionAttempts})");
                                await Task.Delay(4000);
                            }
                        }
                        else
                        {
                            await UpdateConnectionStatus($"Waiting for service to start... (Attempt {connectionAttempts}/{maxConnectionAttempts})");
                            await Task.Delay(5000);
                        }
                    }

                    if (connectionSucceeded)
                    {
                        return true;
                    }

                    await UpdateConnectionStatus("Failed to establish connection to SybeTia service.");

                    // Wait before next attempt (except for the last attempt)
                    if (currentAttempt < maxAttempts)
                    {
                        await UpdateConnectionStatus("Connection failed. Retrying in 5 seconds...");
                        await Task.Delay(TimeSpan.FromSeconds(5));
                    }
                }
                catch (Exception ex)
                {
                    // Log the specific error but continue with next
                    await SendLog(new CLib.Models.Log()
                    {
                        Name = "MCC-PASSAVANTE-CONNECT-ATTEMPT",
                        Category = CLib.Const.LogCategory_e.Warning,
                        Value = $"Attempt {currentAttempt} failed: {ex.Message}"
                    });
                }
            }

            return false;
        }

        private async Task UpdateConnectionStatus(string status)
        {
            try
            {
                IMCUserInterface? USERINTERFACE = MCContext.APPINSTANCE?.USERINTERFACE;
                if (USERINTERFACE != null)
                {
                    await USERINTERFACE.Dispatcher.InvokeAsync(() =>
                    {
                        USERINTERFACE.UpdateConnectionStatusMessage(status);
                    });
                }
            }
            catch (Exception)
            {
                // Silent fail for UI updates - don't want to break the main flow
            }
        }

        public async Task<bool> Disconnect()
        {
            try
            {
                // Desconectar cliente
                if (Passavante != null)
                    await Passavante.DisposeAsync();
            }
            catch (Exception e) { }

            // Desconectar de auth
            return await _AuthController.LogOut();
        }

        public bool IsLoggedIn
        {
            get
            {
                bool auth = Passavante != null && (
                    StorageManager.Instance.AUTH.CurrentDevice.Status == CLib.Const.DeviceStatus_e.ACTIVE
                    || StorageManager.Instance.AUTH.CurrentDevice.Status == CLib.Const.DeviceStatus_e.CustomLicense
                    || StorageManager.Instance.AUTH.CurrentDevice.Status == CLib.Const.DeviceStatus_e.FullLicensed);
                return auth;
            }
        }

        public void LoadPassavante()
        {
            // Start passavante
            if (!Passavante.IsStarted)
            {
                Passavante.MessageReceived -= this.OnReceiveMessage;
                Passavante.MessageReceived += this.OnReceiveMessage;
                Passavante.Start();
            }
        }

        // On receive a message from servers
        private async Task OnReceiveMessage(ArautoMessage message)
        {
            var USERINTERFACE = MCContext.APPINSTANCE?.USERINTERFACE;
            IMCDispatcher? dispatcher = USERINTERFACE?.Dispatcher;
            if (dispatcher == null)
                return;

            switch (message.EventName)
            {


                /*###########################################
                 #     REQUEST CLIENT DEVICE INFO            #
                 ###########################################*/
                case "device:statusUpdate":
                    LoadResponse? deviceLoadInfo = message.GetContent<LoadResponse>();
                    if (deviceLoadInfo != null)
                    {
                        // update stats from response
                        await dispatcher.InvokeAsync(() =>
                        {
                            StorageManager.Instance.AUTH.CurrentDevice.Status = deviceLoadInfo.DeviceStatus;

                            // Cargar secciones válidas
                            StorageManager.Instance.AUTH.CurrentDevice.SetValidSections(deviceLoadInfo.Loaded,
                                StorageManager.Instance.SECTIONS.Content.ToList());

                            // Adquirir configuraciones
                            StorageManager.Instance.CONFIGS.SUPPORT_FILE_PATH = RegManager.GetPropValue(MCRegKey_e.SupportFilePath);

                        });

                            if (!IsLoaded)
                            {
                                await USERINTERFACE.OnFinishLoading();
                                IsLoaded = true;
                            }


                    }
                    break;


                /*###########################################
                 #           UPDATE DEVICE SESSION           #
                 ###########################################*/
                case "device:sessionRenew":
                    string? session = message.GetContent<string>();
                    if (!string.IsNullOrEmpty(session))
                    {
                        // Cargar bearer
                        await dispatcher.InvokeAsync(new Action(() =>
                        {
                            // Reemplazar si existiese el token
                            string token;
                            if (StorageManager.Instance.AUTH.CurrentDevice.SessionContext.TryGetValue("Bearer", out token))
                                StorageManager.Instance.AUTH.CurrentDevice.SessionContext.Remove("Bearer");
                            // Agregar el nuevo token
                            StorageManager.Instance.AUTH.CurrentDevice.SessionContext.Add("Bearer", session);
                        }));
                        break;
                    }
                    break;


                /*###########################################
                 #                UPDATE ISSUES              #
                 ###########################################*/
                case "issue:updated":
                    List<Issue>? issuesReadToMerge = message.GetContent<List<Issue>>();
                    if (issuesReadToMerge != null)
                    {
                        await dispatcher.InvokeAsync(() =>
                        {
                            StorageManager.Instance.ISSUES.Merge(issuesReadToMerge);
                        });
                    }
                    break;

                /*###########################################
                 #            RECEIVE ISSUES OWN             #
                 ###########################################*/
                case "issue:own:response":
                    List<Issue>? issuesRead = message.GetContent<List<Issue>>();
                    if (issuesRead != null)
                    {
                        await dispatcher.InvokeAsync(() =>
                        {
                            StorageManager.Instance.ISSUES.Set(issuesRead);
                        });
                    }
                    break;

                /*###########################################
                 # RECEIVE ISSUES NOT LISTED PRODUCTS      #
                 ###########################################*/
                case "issue:notListedProducts:response":
                    List<CLib.Const.Products_e>? notListedProductsRead = message.GetContent<List<CLib.Const.Products_e>>();
                    List<NotListedProduct>? notListedProducts = notListedProductsRead?.Select(p => new NotListedProduct() { Product = p }).ToList();
                    if (notListedProducts != null)
                    {
                        await dispatcher.InvokeAsync(() =>
                        {
                            StorageManager.Instance.NOTLISTEDPRODUCTS.Set(notListedProducts);
                        });
                    }
                    break;

                /*###########################################
                 # RECEIVE ISSUES CREATE REQUEST RESPONSE  #
                 ###########################################*/
                case "issue:createRequest:response":
                    IssueCreateRequestResponse? issueResponse = message.GetContent<IssueCreateRequestResponse>();
                    await dispatcher.InvokeAsync(async () =>
                    {
                        Issue? issueReturned = null;

                        // Respuesta a request de issue
                        // si el resultado es null, indica que no se pudo empaquetar el issue reporte por usuario
                        // esto quiere decir que el problema se registró y se ubicó en pendientes, por lo tanto
                        // trataremos de traer de donde vino
                        if (issueResponse?.Result != null)
                        {
                            issueReturned = RemovePendingIssue(issueResponse.Result);
                            StorageManager.Instance.ISSUES.Add(issueResponse.Result);
                        }

                        // Adquirir status
                        IssueCreateRequestStatus_e status = issueResponse?.Result != null ?
                            IssueCreateRequestStatus_e.Success :
                            IssueCreateRequestStatus_e.Failed;

                        // Alertar
                        if (issueReturned != null || status == IssueCreateRequestStatus_e.Failed)
                            await USERINTERFACE.CONTROLLERS_MANAGER.SupportController.SetNewIssue_StatusChange(status, issueResponse?.Message);
                    });
                    break;


                /*###########################################
                 #           RECEIVE BLOG GET  ALL         #
                 ###########################################*/
                case "blog:getAll:response":
                    List<Blog>? blogRead = message.GetContent<List<Blog>>();
                    if (blogRead != null)
                    {
                        await dispatcher.InvokeAsync(() =>
                        {
                            StorageManager.Instance.BLOG.Set(blogRead);
                        });
                    }
                    break;


                /*###########################################
                 #       RECEIVE APP LOAD SECTIONS         #
                 ###########################################*/
                case "section:appLoad:response":
                    List<Section>? sectionsRead = message.GetContent<List<Section>>();
                    if (sectionsRead != null)
                    {
                        await dispatcher.InvokeAsync(() =>
                        {
                            StorageManager.Instance.SECTIONS.Set(sectionsRead);
                        });
                        // Cargar datos iniciales
                        if (!IsLoaded)
                        {
                            Task.Run(async () =>
                            {
                                await LoadDeviceClient();
                                await GetNotListedProducts();
                                await GetLicenses();
                            });
                        }
                    }
                    break;

                /*###########################################
                 #           RECEIVE TOOLS GET OWN         #
                 ###########################################*/
                case "tool:getOwn:response":
                    List<CLib.Models.Tool>? toolsRead = message.GetContent<List<CLib.Models.Tool>>();
                    if (toolsRead != null)
                    {
                        await dispatcher.InvokeAsync(async () =>
                        {
                            List<string> favToolsIdx = (await ToolFavouritesManager.GetAll()).ToList();
                            // Marcar los favoritos
                            if (favToolsIdx.Count > 0)
                            {
                                foreach (CLib.Models.Tool toolRead in toolsRead)
                                {
                                    if (favToolsIdx.Contains(toolRead.ID))
                                    {
                                        List<ToolsSections_e> updateList = [.. toolRead.AssociatedSections];
                                        updateList.Add(ToolsSections_e.Favourite);
                                        toolRead.AssociatedSections = [.. updateList];
                                    }
                                }
                            }

                            // Cargar Ejecutor
                            await ExecuterController.Load(toolsRead);
                        });
                    }
                    break;


                /*###########################################
                 #           RECEIVE SOLUTIONS GET ALL     #
                 ###########################################*/
                case "solution:getAll:response":
                    List<Solution>? solutionsRead = message.GetContent<List<Solution>>();
                    if (solutionsRead != null)
                    {
                        await dispatcher.InvokeAsync(() =>
                        {
                            StorageManager.Instance.SOLUTIONS.Set(solutionsRead);
                        });
                    }
                    break;


                /*###########################################
                 #           RECEIVE WEBINARS GET ALL      #
                 ###########################################*/
                case "webinar:getAll:response":
                    List<Webinar>? webinarsRead = message.GetContent<List<Webinar>>();
                    if (webinarsRead != null)
                    {
                        await dispatcher.InvokeAsync(() =>
                        {
                            StorageManager.Instance.WEBINARS.Set(webinarsRead);
                        });
                    }
                    break;


                /*###########################################
                 #           RECEIVE TRAININGS GET ALL      #
                 ###########################################*/
                case "training:getAll:response":
                    List<CLib.Models.Training>? trainingsRead = message.GetContent<List<CLib.Models.Training>>();
                    if (trainingsRead != null)
                    {
                        await dispatcher.InvokeAsync(() =>
                        {
                            StorageManager.Instance.TRAININGS.Set(trainingsRead);
                        });
                    }
                    break;


                /*###########################################
                 #           RECEIVE LOCALES GET ALL       #
                 ###########################################*/
                case "locales:getAll:response":
                    var localesRead = message.GetContent<List<CLib.Models.Locales.MCLocale>>();
                    if (localesRead != null)
                    {
                        await dispatcher.InvokeAsync(() =>
                        {
                            LocalesManager.LoadLocales(localesRead.ToDictionary(l => l.LocaleCode, l => l));
                        });
                    }
                    break;

                /*###########################################
                 #           RECEIVE LICENSE GET OWN       #
                 ###########################################*/
                case "license:getOwn:response":
                case "license:updated":
                    var licensesRead = message.GetContent<List<License>>();
                    if (licensesRead != null)
                    {
                        await dispatcher.InvokeAsync(() =>
                        {
                            StorageManager.Instance.LICENSES.Set(licensesRead);
                            MCContext.APPINSTANCE.USERINTERFACE.CONTROLLERS_MANAGER.LicenseController.UpdateLicenseStatusIcon();
                        });
                    }
                    break;

                /*###########################################
                 #           RECEIVE VERSION GET ALL       #
                 ###########################################*/
                case "version:getAll:response":
                    var versionsRead = message.GetContent<List<MCVersion>>();
                    if (versionsRead != null)
                    {
                        await dispatcher.InvokeAsync(() =>
                        {
                            StorageManager.Instance.VERSIONS.Set(versionsRead);
                        });
                    }
                    break;

                /*###########################################
                 #       RECEIVE VERSION CHECK UPDATES     #
                 ###########################################*/
                case "version:checkForUpdates:response":
                    var updateInfo = message.GetContent<MCVersion>();
                    if (updateInfo != null)
                    {
                        await dispatcher.InvokeAsync(() => {
                            MCContext.APPINSTANCE.USERINTERFACE.CONTROLLERS_MANAGER.SettingController.OnReceivedCheckForUpdatesResponse(updateInfo);
                        });
                    }
                    break;

                /*###########################################
                 #           RECEIVE VERSION UPDATE NOW    #
                 ###########################################*/
                case "version:updatenow:response":
                    var updateResponse = message.GetContent<UpdateNowResponse>();
                    if (updateResponse != null)
                    {
                        await dispatcher.InvokeAsync(() => {
                            MCContext.APPINSTANCE.USERINTERFACE.CONTROLLERS_MANAGER.SettingController.OnReceivedUpdateNowResponse(updateResponse);
                        });
                    }
                    break;

                /*###########################################
                 #           RECEIVE UPDATE IN PROGRESS    #
                 ###########################################*/
                case "version:updateInProgress":
                    var updateProgressInfo = message.GetContent<UpdateInProgressInfo>();
                    if (updateProgressInfo != null)
                    {
                        await dispatcher.InvokeAsync(() => {
                            MCContext.APPINSTANCE.USERINTERFACE.CONTROLLERS_MANAGER.SettingController.OnUpdateInProgress(updateProgressInfo);
                        });
                    }
                    break;

                /*###########################################
                 #            HEARTBEAT                    #
                 ###########################################*/
                case "generic:heartbeat":
                    break;

                /*###########################################
                 #            DEFAULT                      #
                 ###########################################*/
                case "generic":
                    break;
            }

        } // End of OnMessage


        internal async Task<bool> SendLog(CLib.Models.Log data)
        {
            if (Passavante == null)
                return false;

            data.Version = CGenerals.AppVersion.Version.ToString();

            try
            {
                ArautoMessage msg = new ArautoMessage() { SenderName = "Client", EventName = "log:submit" };
                msg.SetContent(data);
                await Passavante.SendMessageAsync(msg);
                return true;
            }
            catch
            {
                return false;
            }
        }

        //! GET ALLS
        public async Task<bool> GetAllVersions(GetVersionRequestFilter data)
        {
            try
            {
                ArautoMessage requestVersions = new ArautoMessage() { SenderName = "Client", EventName = "version:getAll" };
                requestVersions.SetContent(data);
                await Passavante.SendMessageAsync(requestVersions);
                return true;
            }
            catch
            {
                return false;
            }
        }
        public async Task<bool> GetLocales()
        {
            try
            {
                ArautoMessage requestLocales = new ArautoMessage() { SenderName = "Client", EventName = "locales:getAll" };
                await Passavante.SendMessageAsync(requestLocales);
                return true;
            }
            catch
            {
                return false;
            }
        }
        public async Task<bool> GetLicenses()
        {
            try
            {
                // Generar petición
                ArautoMessage requestLicense = new ArautoMessage() { SenderName = "Client", EventName = "license:getOwn" };
                await Passavante.SendMessageAsync(requestLicense);
                return true;
            }
            catch
            {
                return false;
            }
        }
        public async Task<bool> GetSections()
        {
            try
            {
                ArautoMessage requestSection = new ArautoMessage() { SenderName = "Client", EventName = "section:appLoad" };
                await Passavante.SendMessageAsync(requestSection);
                return true;
            }
            catch
            {
                return false;
            }
        }
        public async Task<bool> GetWebinars()
        {
            try
            {
                ArautoMessage requestWebinars = new ArautoMessage() { SenderName = "Client", EventName = "webinar:getAll" };
                await Passavante.SendMessageAsync(requestWebinars);
                return true;
            }
            catch
            {
                return false;
            }
        }
        public async Task<bool> GetTrainings()
        {
            try
            {
                ArautoMessage requestTrainings = new ArautoMessage() { SenderName = "Client", EventName = "training:getAll" };
                await Passavante.SendMessageAsync(requestTrainings);
                return true;
            }
            catch
            {
                return false;
            }
        }
        public async Task<bool> GetBlog()
        {
            try
            {
                // Generar petición
                ArautoMessage requestBlog = new ArautoMessage() { SenderName = "Client", EventName = "blog:getAll" };
                await Passavante.SendMessageAsync(requestBlog);
                return true;
            }
            catch
            {
                return false;
            }
        }
        public async Task<bool> GetSolutions()
        {
            try
            {
                ArautoMessage requestSolutions = new ArautoMessage() { SenderName = "Client", EventName = "solution:getAll" };
                await Passavante.SendMessageAsync(requestSolutions);
                return true;
            }
            catch
            {
                return false;
            }
        }
        public async Task<bool> GetTools()
        {
            try
            {
                ArautoMessage requestTools = new ArautoMessage() { SenderName = "Client", EventName = "tool:getOwn" };
                await Passavante.SendMessageAsync(requestTools);
                return true;
            }
            catch
            {
                return false;
            }
        }
        public async Task<bool> GetIssues()
        {
            try
            {
                // Generar petición
                ArautoMessage requestIssues = new ArautoMessage() { SenderName = "Client", EventName = "issue:own" };
                await Passavante.SendMessageAsync(requestIssues);
                return true;
            }
            catch
            {
                return false;
            }
        }
        //! GET ALLS

        public void MergeUpdateNotifications(List<Notification> updates)
        {
            foreach (var notification in updates)
            {
                // Look if already contains an update notification
                var existingNotification = StorageManager.Instance.NOTIFICATIONS.Content.Where(n => n.Id == notification.Id).FirstOrDefault();
                // If not found, add new
                if (existingNotification == null)
                    StorageManager.Instance.NOTIFICATIONS.Content.Add(notification);
                else
                {
                    // update existeng->
                    int index = StorageManager.Instance.NOTIFICATIONS.Content.IndexOf(existingNotification);
                    StorageManager.Instance.NOTIFICATIONS.Content[index] = notification;
                }
            }
        }


        public async Task CreateIssue(Issue issue)
        {
            try
            {
                var swInstance = SybeTia.CCLib.MCContext.APPINSTANCE?.SWInstance;

                // add solidworks info
                issue.SolidWorksAddins = SWSystemInfo.GetSolidWorksAddins(swInstance);
                issue.SolidWorksVersion = SWSystemInfo.GetSolidWorksVersion(swInstance);
                // add solidworks serials instaleds
                issue.SolidWorksProducts = SWSystemInfo.GetInstalledSolidWorksProducts();
                issue.SolidWorksProductsData = JsonConvert.SerializeObject(issue.SolidWorksProducts);

                // Message queued
                WINNotificationManager.ThrowNotification(new Notification()
                {
                    Title = LocalesManager.CurrentLocale.SECTIONS.SUPPORT.ISSUE_FORM_ONSUBMIT.NEW_ISSUE_PROCESSING_NOTIFICATION_TITLE,
                    Description = LocalesManager.CurrentLocale.SECTIONS.SUPPORT.ISSUE_FORM_ONSUBMIT.NEW_ISSUE_PROCESSING_NOTIFICATION_DESCRIPTION,
                    Category = NotificationCategories_e.ISSUES,
                    RegistryDate = DateTime.Now
                });
                // Guardar el issue en memoria pendientes a la espera de confirmación
                // esto porque mientras en el server se crea la relación con las imagenes
                // el cliente espera una respuesta con el id del issue creado por si debe mandar las imagenes
                // momento elegido por los reportistas
                Issue? issueFilled = ObjectHelper.GetConvertedObject<Issue>(issue);
                if (issueFilled != null) StorageManager.Instance.PENDING_ISSUES.Add(issueFilled);

                ArautoMessage requestCreateIssue = new ArautoMessage() { SenderName = "Client", EventName = "issue:createRequest" };
                requestCreateIssue.SetContent(issue);
                await Passavante.SendMessageAsync(requestCreateIssue);
            }
            catch (Exception ex)
            {
                RemovePendingIssue(issue);

                // The status change dispatches itself onto the UI thread.
                var USERINTERFACE = MCContext.APPINSTANCE?.USERINTERFACE;
                if (USERINTERFACE?.Dispatcher != null)
                    await USERINTERFACE.CONTROLLERS_MANAGER.SupportController.SetNewIssue_StatusChange(IssueCreateRequestStatus_e.Failed, ex.Message);
                return;
            }
        }

        /// <summary>
        /// A pending issue is matched by its title, description, phone contact and requester name;
        /// the match, if any, is taken out of the pending list and returned.
        /// </summary>
        private static Issue? RemovePendingIssue(Issue issue)
        {
            Issue? pendingIssue = StorageManager.Instance.PENDING_ISSUES
                .FirstOrDefault(i => i.Title == issue.Title
                                     && i.Description == issue.Description
                                     && i.PhoneContact == issue.PhoneContact
                                     && i.RequesterName == issue.RequesterName);
            if (pendingIssue != null)
                StorageManager.Instance.PENDING_ISSUES.Remove(pendingIssue);
            return pendingIssue;
        }

        internal async Task<bool> GetNotListedProducts()
        {
            try
            {
                ArautoMessage requestGetIssueProducts = new ArautoMessage() { SenderName = "Client", EventName = "issue:notListedProducts" };
                await Passavante.SendMessageAsync(requestGetIssueProducts);
                return true;
            }
            catch
            {
                return false;
            }
        }

        internal async Task LoadDeviceClient()
        {
            LoadClientRequest loadRequest = new LoadClientRequest()
            {
                HardwareData = new Dictionary<string, string>()
                    {
                        { "COMPUTER_NAME", StorageManager.Instance.AUTH.CurrentDevice.ComputerName },
                        { "WINDOWS_ID", StorageManager.Instance.AUTH.CurrentDevice.Windows.ToString() },
                        { "DISK", StorageManager.Instance.AUTH.CurrentDevice.Disk },
                        { "MAC_ADDRESS", StorageManager.Instance.AUTH.CurrentDevice.MacAddress },
                        { "PROCESSOR", StorageManager.Instance.AUTH.CurrentDevice.Processor },
                        { "COMPUTER_MODEL", StorageManager.Instance.AUTH.CurrentDevice.Model },
                        { "USERDOMAIN_NAME", StorageManager.Instance.AUTH.CurrentDevice.UserDomainName }}.ToArray(),
                LicenseData = [.. StorageManager.Instance.AUTH.CurrentDevice.Licenses],
                Locale = LocalesManager.GetCurrentLocaleCode(),
                CurrentVersion = CGenerals.AppVersion
            };
            ArautoMessage requestLoad = new ArautoMessage() { SenderName = "Client", EventName = "device:load" };
            requestLoad.SetContent(loadRequest);
            await Passavante.SendMessageAsync(requestLoad);
        }
    }
}
