/*
 * Holds one shared object that groups every data store of the application, created lazily on the
 * first read of Instance. Each keyed store reconciles items by its own id, while PENDING_ISSUES is
 * a plain list with no id matching and no change notification. The properties have private setters
 * that the shown code never uses, so callers always get the same store objects.
 */
using System;
using System.Collections.Generic;
using SybeTia.CLib.Models;
using SybeTia.CCLib.Models;

namespace SybeTia.CCLib.Storage
{
    public class StorageManager
    {
        /// <summary>
        /// Lazy in its default mode builds the instance only once, even when several threads read
        /// Instance at the same time.
        /// </summary>
        private static readonly Lazy<StorageManager> _instance = new Lazy<StorageManager>(() => new StorageManager());

        private StorageManager() { }
        public static StorageManager Instance => _instance.Value;

        public ToolsStorage TOOLS { get; private set; } = new ToolsStorage();

        public AuthStorage AUTH { get; private set; } = new AuthStorage();

        public LocalesStorage LOCALES { get; private set; } = new LocalesStorage();

        public ConfigurationsStorage CONFIGS { get; private set; } = new ConfigurationsStorage();

        public SectionsStorage SECTIONS { get; private set; } = new SectionsStorage();

        public SettingsStorage SETTINGS { get; private set; } = new SettingsStorage();

        public VersionsStorage VERSIONS { get; private set; } = new VersionsStorage();

        public LicensesStorage LICENSES { get; private set; } = new LicensesStorage();

        public TrainingsStorage TRAININGS { get; private set; } = new TrainingsStorage();

        public BlogStorage BLOG { get; private set; } = new BlogStorage();

        public WebinarsStorage WEBINARS { get; private set; } = new WebinarsStorage();

        public IssuesStorage ISSUES { get; private set; } = new IssuesStorage();

        public List<Issue> PENDING_ISSUES { get; private set; } = new List<Issue>();

        public NotificationsStorage NOTIFICATIONS { get; private set; } = new NotificationsStorage();

        public SolutionsStorage SOLUTIONS { get; private set; } = new SolutionsStorage();

        public NotListedProductsStorage NOTLISTEDPRODUCTS { get; private set; } = new NotListedProductsStorage();

    }
}
