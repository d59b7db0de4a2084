using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Models;
using SybeTia.CLib.Helpers;
using SybeTia.CLib.Models;
using SybeTia.CLib.Models.Locales;
using Newtonsoft.Json;
using System.Net;
using System.Net.Http.Headers;
using System.Net.Http.Json;
using System.Text;
using static SybeTia.CCLib.Const;
using static SybeTia.CLib.Const;

namespace SybeTia.Client
{
    internal static class CLRoute
    {
        static HttpClient HttpClient { get; set; } = new HttpClient() { Timeout = TimeSpan.FromSeconds(120) };
        public static MCClientGeneralData GeneralData { get; private set; } = new();


        private static readonly Dictionary<string, string> commonUrlParameters = new() {
            {
                "User-Agent",$"SybeTia_CL/{CGenerals.AppVersion}"
            },
            {
                "CurrentLocale",LocalesManager.GetCurrentLocaleCode()
            }
        };
        internal static MCClient? MainInstance;

        private static readonly string webUri = "https://portal.example/";
        private static readonly string webInnerViewUri = "https://panel.example/";
        private static Uri apiUrl => new(webUri + "api/");
        public static bool IsLoaded = false;


        public static void Load()
        {
            GeneralData.LoadStatus = [];
            if (HttpClient.BaseAddress != apiUrl)
            {
                HttpClient.BaseAddress = apiUrl;
                foreach (var header in commonUrlParameters) HttpClient.DefaultRequestHeaders.Add(header.Key, header.Value);
            }
        }
        public static async Task<bool> LogIn()
        {
            try
            {
                var sessionToken = RegManager.GetPropValue(MCRegKey_e.SessionToken);
                if (!string.IsNullOrEmpty(sessionToken))
                {
                    AddSessionTokenHeader(sessionToken);
                    if (await IsCurrentSessionValid()) return true;
                }
                return await NewLogIn();
            }
            catch
            {
                return false;
            }
        }
        public static async Task<bool> NewLogIn()
        {
            try
            {
                var response = await MCSendPostAsync(new[] { CGenerals.CurrentDevice.Id, CGenerals.CurrentDevice.Windows }, "Auth/LogInWindows");
                if (response.IsSuccessStatusCode)
                {
                    Console.WriteLine("Solicitação POST bem-sucedida!");
                    var logData = JsonConvert.DeserializeObject<LogInResponse>(response.Content.ReadAsStringAsync().Result);
                    if (logData != null && logData.Session != null)
                    {
                        AddSessionTokenHeader(logData.Session.JwtToken);
                        return await IsCurrentSessionValid();
                    }
                }
                return false;
            }
            catch (Exception ex)
            {
                return false;
            }
        }
        private static void AddSessionTokenHeader(string token)
        {
            HttpClient.DefaultRequestHeaders.Authorization = new AuthenticationHeaderValue("Bearer", token);
            if (CGenerals.CurrentDevice.SessionContext.TryGetValue("Bearer", out _))
                CGenerals.CurrentDevice.SessionContext.Remove("Bearer");
            CGenerals.CurrentDevice.SessionContext.Add("Bearer", token);
            RegManager.SetPropValue(MCRegKey_e.SessionToken, token);
        }
        public static async Task<bool> LogOut()
        {
            try
            {
                var response = await MCSendPostAsync(new object(), "Auth/LogOut");
                if (response.IsSuccessStatusCode)
                {
                    CGenerals.CurrentDevice.Status = DeviceStatus_e.Disconnected;
                    return true;

                }
            }
            catch
            {
            }
            return false;
        }
        public static async Task<bool> IsCurrentSessionValid()
        {
            try
            {
                var response = await MCSendGetAsync("Auth/Status");
                UpdateUserOnlineStatus(response.StatusCode);
                if (CGenerals.CurrentDevice.Status == DeviceStatus_e.Connected && response.StatusCode != HttpStatusCode.Unauthorized)
                {
                    return true;
                }
            }
            catch (Exception)
            {
            }
            return false;
        }
        public static async Task<bool> LoadLocales()
        {
            Dictionary<string, MCLocale> LocalesContent = [];
            var res = false;
            if (IsLoggedIn)
            {
                try
                {
                    var response = await MCSendGetAsync("Information/GetLocales");
                    if (response.IsSuccessStatusCode)
                    {
                        LocalesContent = await response.Content.ReadFromJsonAsync<Dictionary<string, MCLocale>>();
                        res = true;
                    }
                }
                catch (Exception)
                {
                }
            }
            LocalesManager.LoadLocales(LocalesContent);
            return res;

        }
        public static async Task WaitUntilLoaded()
        {
            var attempts = 10;
            while (!IsLoaded && attempts > 0)
            {
                attempts--;
                await Task.Delay(10);
            }
        }
        public static async Task<bool> LoadClient()
        {
            if (IsLoggedIn)
            {
                try
                {
                    // Enviar solicitação POST
                    var load = new LoadClientRequest();
                    load.HardwareData = new Dictionary<string, string>
                    {
                        { "COMPUTER_NAME",CGenerals.CurrentDevice.ComputerName },
                        { "WINDOWS_ID",CGenerals.CurrentDevice.Windows.ToString()! },
                        { "DISK",CGenerals.CurrentDevice.Disk },
                        { "MAC_ADDRESS",CGenerals.CurrentDevice.MacAddress },
                        { "PROCESSOR",CGenerals.CurrentDevice.Processor },
                        { "COMPUTER_MODEL",CGenerals.CurrentDevice.Model },
                        { "USERDOMAIN_NAME",CGenerals.CurrentDevice.UserDomainName }
                    }.ToArray();
                    load.LicenseData = [.. CGenerals.CurrentDevice.Licenses];
                    load.Locale = LocalesManager.GetCurrentLocaleCode();
                    load.CurrentVersion = CGenerals.AppVersion;
                    var response = await MCSendPostAsync(load, "Information/LoadClient");

                    // Verificar se a solicitação foi bem-sucedida
                    if (response.IsSuccessStatusCode)
                    {
                        var loadResponse = await response.Content.ReadFromJsonAsync<LoadResponse>();
                        if (loadResponse != null)
                        {
                            GeneralData.LoadStatus = loadResponse.Loaded;
                            CGenerals.CurrentDevice.webUrl = webUri;
                            CGenerals.CurrentDevice.webInnerViewUrl = webInnerViewUri;
                            CGenerals.CurrentDevice.Status = loadResponse.DeviceStatus;
                            CGenerals.CurrentDevice.SupportPath = RegManager.GetPropValue(MCRegKey_e.SupportFilePath);
                            return true;
                        }
                        return false;
                    }
                }
                catch
                {
                }
            }

            return false;
        }

        private static async Task<HttpResponseMessage> MCSendPostAsync(object Content, string endpointLocation)
        {
            var jsonContent = new StringContent(JsonConvert.SerializeObject(Content), Encoding.UTF8, "application/json");
            UpdateHeaderLocale();
            return await HttpClient.PostAsync(endpointLocation, jsonContent);
        }
        private static async Task<HttpResponseMessage> MCSendGetAsync(string endpointLocation)
        {
            await Task.Delay(1);
            UpdateHeaderLocale();
            return await HttpClient.GetAsync(endpointLocation);
        }
        private static void UpdateUserOnlineStatus(HttpStatusCode HttpStatusCode)
        {
            if (HttpStatusCode == HttpStatusCode.NotFound) CGenerals.CurrentDevice.Status = DeviceStatus_e.Disconnected;
            else if (HttpStatusCode == HttpStatusCode.Conflict) CGenerals.CurrentDevice.Status = DeviceStatus_e.IDMismatch;
            else CGenerals.CurrentDevice.Status = DeviceStatus_e.Connected;
        }
        private static void UpdateHeaderLocale()
        {
            HttpClient.DefaultRequestHeaders.Remove("CurrentLocale");
            HttpClient.DefaultRequestHeaders.Add("CurrentLocale", LocalesManager.GetCurrentLocaleCode());
        }

        public static async Task<bool> GetOrGenerateSupportPath()
        {
            if (IsLoggedIn)
            {
                try
                {
                    if (File.Exists(CGenerals.CurrentDevice.SupportPath)) return false;
                    var postResponse = await MCSendGetAsync("Information/GetSupport");
                    // Verificar se a solicitação foi bem-sucedida
                    if (postResponse.IsSuccessStatusCode)
                    {
                        Console.WriteLine("Solicitação POST bem-sucedida!");
                        var supportData = await postResponse.Content.ReadAsByteArrayAsync();
                        CGenerals.CurrentDevice.SupportPath = $"{Path.GetTempPath()}{Guid.NewGuid()}.exe";
                        if (supportData.Length > 0)
                        {
                            File.WriteAllBytes(CGenerals.CurrentDevice.SupportPath, supportData);
                            RegManager.SetPropValue(MCRegKey_e.SupportFilePath, CGenerals.CurrentDevice.SupportPath);
                        }
                        else
                            MainInstance?.Request(new()
                            {
                                Type = MCClientRequestType_e.SendLog,
                                Body = new CLib.Models.Log() { Name = $"MCC-EMPTY-SUPPORTPATH", Category = LogCategory_e.Error, Value = postResponse.ToString() }
                            });
                        return true;
                    }
                }
                catch { }
            }
            return false;
        }
        public static async Task<bool> SendLog(CLib.Models.Log data)
        {
            if (IsLoggedIn)
            {
                try
                {
                    var postResponse = await MCSendPostAsync(data, "Log/Submit");
                    if (postResponse.IsSuccessStatusCode) return true;
                }
                catch
                {
                }
            }
            return false;
        }
        public static async Task<bool> Signup()
        {
            try
            {
                var load = new SignupRequest();
                load.HardwareData = new Dictionary<string, string>
                {
                    { "COMPUTER_NAME",CGenerals.CurrentDevice.ComputerName },
                    { "WINDOWS_ID",CGenerals.CurrentDevice.Windows.ToString()! },
                    { "DISK",CGenerals.CurrentDevice.Disk },
                    { "MAC_ADDRESS",CGenerals.CurrentDevice.MacAddress },
                    { "PROCESSOR",CGenerals.CurrentDevice.Processor },
                    { "USERDOMAIN_NAME",CGenerals.CurrentDevice.UserDomainName },
                    { "COMPUTER_MODEL",CGenerals.CurrentDevice.Model }
                }.ToArray();
                load.LicenseData = [.. CGenerals.CurrentDevice.Licenses];

                // Enviar solicitação POST
                var response = await MCSendPostAsync(load, $"Auth/Signup");

                // Verificar se a solicitação foi bem-sucedida
                if (response.IsSuccessStatusCode)
                {
                    Console.WriteLine("Solicitação POST bem-sucedida!");
                    // Ler e processar a resposta
                    var signupResponse = JsonConvert.DeserializeObject<string>(response.Content.ReadAsStringAsync().Result) ?? string.Empty;
                    RegManager.SetPropValue(MCRegKey_e.login, signupResponse);
                    CGenerals.CurrentDevice.Id = Guid.Parse(signupResponse);
                }
            }
            catch (Exception ex)
            {
                return false;
            }
            return false;
        }
        public static bool IsLoggedIn { get => CGenerals.CurrentDevice.Status is DeviceStatus_e.Connected or DeviceStatus_e.Trial; }


        public static async Task<bool> GetNotifications()
        {
            if (IsLoggedIn)
            {
                try
                {
                    var response = await MCSendGetAsync("Notification");

                    // Verificar se a solicitação foi bem-sucedida
                    if (response.IsSuccessStatusCode)
                    {
                        Console.WriteLine("Solicitação POST bem-sucedida!");
                        // Ler e processar a resposta
                        var notificationsList = JsonConvert.DeserializeObject<List<Notification>>(response.Content.ReadAsStringAsync().Result);
                        if (notificationsList != null)
                        {
                            MergeUpdateNotifications(notificationsList);
                            return true;
                        }
                    }
                }
                catch
                {
                }
            }
            return false;
        }
        public static async Task<bool> GetAllVersions(GetAllVersionsRequest data)
        {
            var requestParameters = UrlQueryGenerator.BuildQueryString(data);
            var response = await MCSendGetAsync("Version" + requestParameters);

            // Verificar se a solicitação foi bem-sucedida
            if (response.IsSuccessStatusCode)
            {
                Console.WriteLine("Solicitação POST bem-sucedida!");
                // Ler e processar a resposta
                var listWebinars = JsonConvert.DeserializeObject<List<MCVersion>>(response.Content.ReadAsStringAsync().Result);
                if (listWebinars != null)
                {
                    GeneralData.VERSIONS = listWebinars;
                    return true;
                }
            }
            return false;
        }

        public static async Task<bool> GenerateNewInstallation()
        {
            if (IsLoggedIn)
            {
                try
                {
                    var response = await MCSendGetAsync($"Installer/GetInstallationSetup/{(int)RegManager.GetPropValue<MCVersionType_e>(MCRegKey_e.LatestMajorVersionType)}");

                    // Verificar se a solicitação foi bem-sucedida
                    if (response.IsSuccessStatusCode)
                    {
                        Console.WriteLine("Solicitação POST bem-sucedida!");
                        // Ler e processar a resposta
                        var InstallerData = response.Content.ReadAsByteArrayAsync().Result;
                        if (InstallerData != null && InstallerData.Length > 0)
                        {
                            var oldInstallationSetupPath = RegManager.GetPropValue(MCRegKey_e.InstallationSetupPath);
                            if (File.Exists(oldInstallationSetupPath)) File.Delete(oldInstallationSetupPath);
                            var installationSetupPath = Path.Combine(Path.GetTempPath(), $"sybetia_setup_{Guid.NewGuid()}.exe");
                            File.WriteAllBytes(installationSetupPath, InstallerData);
                            RegManager.SetPropValue(MCRegKey_e.InstallationSetupPath, installationSetupPath);
                            return true;
                        }
                    }
                }
                catch
                {
                }
            }
            return false;
        }
        public static async Task<bool> GetLicenses()
        {
            if (IsLoggedIn)
            {
                try
                {
                    var response = await MCSendGetAsync("Information/GetLicenses");

                    // Verificar se a solicitação foi bem-sucedida
                    if (response.IsSuccessStatusCode)
                    {
                        Console.WriteLine("Solicitação POST bem-sucedida!");
                        // Ler e processar a resposta
                        var licensesList = JsonConvert.DeserializeObject<List<License>>(response.Content.ReadAsStringAsync().Result);
                        if (licensesList != null)
                        {
                            GeneralData.LICENSES = licensesList;
                            return true;
                        }
                    }
                }
                catch
                {
                }
            }
            return false;
        }
        public static async Task<bool> GetSections()
        {
            if (IsLoggedIn)
            {

                try
                {
                    var response = await MCSendGetAsync("Information/GetSections");

                    // Verificar se a solicitação foi bem-sucedida
                    if (response.IsSuccessStatusCode)
                    {
                        Console.WriteLine("Solicitação POST bem-sucedida!");
                        // Ler e processar a resposta
                        var sectionsList = JsonConvert.DeserializeObject<List<Section>>(await response.Content.ReadAsStringAsync());
                        if (sectionsList != null)
                        {
                            GeneralData.SECTIONS = sectionsList;
                            return true;
                        }
                    }
                }
                catch
                {
                }
            }
            return false;
        }
        public static async Task<bool> GetWebinars()
        {
            if (IsLoggedIn)
            {

                try
                {
                    var response = await MCSendGetAsync("Information/GetWebinars");

                    // Verificar se a solicitação foi bem-sucedida
                    if (response.IsSuccessStatusCode)
                    {
                        Console.WriteLine("Solicitação POST bem-sucedida!");
                        // Ler e processar a resposta
                        var listWebinars = JsonConvert.DeserializeObject<List<Webinar>>(response.Content.ReadAsStringAsync().Result);
                        if (listWebinars != null)
                        {
                            GeneralData.WEBINARS = listWebinars;
                            return true;
                        }
                    }
                }
                catch
                {
                }
            }
            return false;
        }
        public static async Task<bool> GetTrainings()
        {
            if (IsLoggedIn)
            {

                try
                {
                    var response = await MCSendGetAsync("Information/GetTrainings");

                    // Verificar se a solicitação foi bem-sucedida
                    if (response.IsSuccessStatusCode)
                    {
                        Console.WriteLine("Solicitação POST bem-sucedida!");
                        // Ler e processar a resposta
                        var listTrainings = JsonConvert.DeserializeObject<List<Training>>(response.Content.ReadAsStringAsync().Result);
                        if (listTrainings != null)
                        {
                            GeneralData.TRAININGS = listTrainings;
                            return true;
                        }
                    }
                }
                catch
                {
                }
            }
            return false;
        }
        public static async Task<bool> GetBlog()
        {
            if (IsLoggedIn)
            {

                try
                {
                    var response = await MCSendGetAsync("Information/GetBlog");

                    // Verificar se a solicitação foi bem-sucedida
                    if (response.IsSuccessStatusCode)
                    {
                        Console.WriteLine("Solicitação POST bem-sucedida!");
                        // Ler e processar a resposta
                        var listBlog = JsonConvert.DeserializeObject<List<Blog>>(response.Content.ReadAsStringAsync().Result);
                        if (listBlog != null)
                        {
                            GeneralData.BLOG = listBlog;
                            return true;
                        }
                    }
                }
                catch
                {
                }
            }
            return false;
        }
        public static async Task<bool> GetSolutions()
        {
            if (IsLoggedIn)
            {

                try
                {
                    var response = await MCSendGetAsync("Information/GetSolutions");

                    // Verificar se a solicitação foi bem-sucedida
                    if (response.IsSuccessStatusCode)
                    {
                        Console.WriteLine("Solicitação POST bem-sucedida!");
                        // Ler e processar a resposta
                        var listSolutions = JsonConvert.DeserializeObject<List<Solution>>(response.Content.ReadAsStringAsync().Result);
                        if (listSolutions != null)
                        {
                            GeneralData.SOLUTIONS = listSolutions;
                            return true;
                        }
                    }
                }
                catch
                {
                }
            }
            return false;
        }
        public static async Task<bool> GetTools()
        {
            if (IsLoggedIn)
            {

                try
                {
                    var response = await MCSendGetAsync("Information/GetTools");

                    // Verificar se a solicitação foi bem-sucedida
                    if (response.IsSuccessStatusCode)
                    {
                        Console.WriteLine("Solicitação POST bem-sucedida!");
                        // Ler e processar a resposta
                        var listTools = JsonConvert.DeserializeObject<List<Tool>>(response.Content.ReadAsStringAsync().Result);
                        if (listTools != null)
                        {
                            GeneralData.TOOLS = listTools;
                            return true;
                        }
                    }
                }
                catch
                {
                }
            }
            return false;
        }
        public static async Task<bool> GetIssues()
        {
            if (IsLoggedIn)
            {

                try
                {
                    var response = await MCSendGetAsync("Issue/Own");

                    // Verificar se a solicitação foi bem-sucedida
                    if (response.IsSuccessStatusCode)
                    {
                        Console.WriteLine("Solicitação POST bem-sucedida!");
                        // Ler e processar a resposta
                        var listIssues = JsonConvert.DeserializeObject<List<Issue>>(response.Content.ReadAsStringAsync().Result);
                        if (listIssues != null)
                        {
                            GeneralData.ISSUES = listIssues;
                            return true;
                        }
                    }
                }
                catch
                {
                }
            }
            return false;
        }


        public static void MergeUpdateNotifications(List<Notification> updates)
        {
            foreach (var notification in updates)
            {
                var existing = GeneralData.NOTIFICATIONS.Where(n => n.Id == notification.Id).FirstOrDefault();
                if (existing is null) GeneralData.NOTIFICATIONS.Add(notification);
                else
                {
                    var index = GeneralData.NOTIFICATIONS.IndexOf(existing);
                    GeneralData.NOTIFICATIONS[index] = notification;
                }
            }
        }
        public static async Task<byte[]> GetExecuter()
        {
            if (IsLoggedIn)
            {
                try
                {
                    var response = await MCSendPostAsync(new object(), "Information/GetExecuter");
                    if (response.IsSuccessStatusCode)
                    {
                        Console.WriteLine("Solicitação POST bem-sucedida!");
                        return response.Content.ReadAsByteArrayAsync().Result;
                    }
                }
                catch
                {
                }
            }
            return new byte[0];
        }
        public static async Task<bool> MarkNotificationAsRead(MarkNotificationAsReadRequest request)
        {
            if (IsLoggedIn)
            {
                try
                {
                    var response = await MCSendPostAsync(request, "Notification/MarkNotificationAsRead");
                    if (response.IsSuccessStatusCode)
                    {
                        Console.WriteLine("Solicitação POST bem-sucedida!");
                        var results = JsonConvert.DeserializeObject<bool>(response.Content.ReadAsStringAsync().Result);
                        return results;
                    }
                }
                catch
                {
                }
            }
            return false;
        }
        public static async Task<bool> RejectIssueClosure(Guid issueId)
        {
            if (IsLoggedIn)
            {
                try
                {
                    var response = await MCSendPostAsync(null!, $"Issue/{issueId}/RejectClosure");
                    if (response.IsSuccessStatusCode)
                    {
                        var issue = GeneralData.ISSUES.Where(i => i.Id == issueId).FirstOrDefault();
                        var issueName = issue is null ? issueId.ToString() : issue.Title;
                        var data = new Dictionary<string, string>
                        {
                            { "ISSUETITLE", issueName }
                        };
                        WINNotificationManager.ThrowNotification(new()
                        {
                            Category = NotificationCategories_e.ISSUES,
                            Importance = NotificationImportance_e.Warning,
                            Title = issueName,
                            Description = LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.SUPPORT.ISSUE_REFUSED_AND_REOPENED_MESSAGE, data)
                        });
                        return true;
                    }
                    else if (response.StatusCode == HttpStatusCode.Unauthorized)
                    {
                        if (await NewLogIn()) return await RejectIssueClosure(issueId);
                    }
                }
                catch
                {
                }
            }
            return false;
        }
        public static async Task<IssueCreateRequestResponse> CreateIssue(Issue issue)
        {
            if (IsLoggedIn)
            {
                try
                {
                    var response = await MCSendPostAsync(issue, "Issue");
                    if (response.IsSuccessStatusCode)
                    {
                        Console.WriteLine("Solicitação POST bem-sucedida!");
                        var res = JsonConvert.DeserializeObject<IssueCreateRequestResponse>(await response.Content.ReadAsStringAsync());
                        if (res != null)
                        {
                            return res;
                        }
                    }
                    else if (response.StatusCode == HttpStatusCode.Unauthorized)
                    {
                        if (await NewLogIn()) return await CreateIssue(issue);
                    }
                }
                catch
                {
                }
            }
            return new IssueCreateRequestResponse { Message = "Erro ao criar o pedido" };
        }
        internal static async Task<bool> GetNotListedProducts()
        {
            if (IsLoggedIn)
            {

                try
                {
                    var response = await MCSendGetAsync("Issue/NotListedProducts");

                    // Verificar se a solicitação foi bem-sucedida
                    if (response.IsSuccessStatusCode)
                    {
                        var productsList = JsonConvert.DeserializeObject<List<Products_e>>(response.Content.ReadAsStringAsync().Result);
                        if (productsList != null)
                        {
                            CGenerals.NotListedProducts = productsList;
                            return true;
                        }
                    }
                }
                catch
                {
                }
            }
            return false;
        }
    }
}
