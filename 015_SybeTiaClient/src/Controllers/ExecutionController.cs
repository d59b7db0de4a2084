/*
 * Serves tool requests coming from plugins on top of an Executer instance. Load translates tool
 * titles from the current locale and registers the tools with the executer. It then publishes them
 * to StorageManager, marshalling the storage write to the UI dispatcher when one exists. Request
 * looks up the tool's MCEToolData by ID and loads it on demand from storage if the executer lacks
 * it. It then dispatches on the request type, running UI-bound tool calls through the two Invoke
 * helpers. Requests that produce no specific result return a new plain object.
 */
using SybeTia.CCLib;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CCLib.Models;
using SybeTia.CCLib.Storage;
using SybeTia.CLib.Const;
using SybeTia.CLib.Models;
using SybeTia.CLib.Models.Locales.SECTIONS;
using SybeTia.CLib.Models.Locales.SECTIONS.TOOLS;
using SybeTia.Executer;
using System.Reflection;

namespace SybeTia.Client.Controllers
{
    internal class ExecutionController : IMCClient_ExecuterController
    {
        /// <summary>
        /// Holds the ToolsData list that Request searches, filled by Load and by
        /// LoadAndUpdateToolConfig.
        /// </summary>
        internal readonly Executer.Executer executerObj;
        internal Type executerType;
        public ExecutionController(MCClient mcClient)
        {
            executerObj = new Executer.Executer();
        }

        public async Task Load(List<Tool> tools)
        {
            // The null-conditional chain yields null when there is no app instance or user
            // interface.
            IMCDispatcher? dispatcher = MCContext.APPINSTANCE?.USERINTERFACE?.Dispatcher;

            // With a dispatcher, translation and executer loading run on the calling thread even
            // for an empty list. Only the storage write is marshalled. Titles are set first so
            // subscribers read translated values.
            if (dispatcher is not null)
            {
                // Traducir títulos ANTES de publicar al storage para evitar race condition:
                // UpdateAvailableTools() en MCToolsWindow puede dispararse en cuanto data-changed se emite.
                UpdateToolsTitlesFromLocale(tools);
                executerObj.Load(tools);
                await dispatcher.InvokeAsync(() =>
                {
                    // An empty list is not stored, so existing storage content is kept.
                    if (tools.Count > 0)
                        StorageManager.Instance.TOOLS.Set(tools);
                });
            }
            else if (tools.Count > 0)
            {
                UpdateToolsTitlesFromLocale(tools);
                executerObj.Load(tools);
                StorageManager.Instance.TOOLS.Set(tools);
            }
        }

        /// <summary>
        /// Actualiza los títulos de las herramientas con los valores del idioma
        /// actual desde LocalesManager.
        /// </summary>
        /// <param name="tools">Lista de herramientas con los títulos por defecto del servidor.</param>
        private void UpdateToolsTitlesFromLocale(List<Tool> tools)
        {
            MCToolsLocale locale = LocalesManager.CurrentLocale.SECTIONS.TOOLS;

            PropertyInfo[] toolLocaleProps = typeof(MCToolsLocale).GetProperties();
            // Each MCToolsLocale property of a MCToolLocaleBase type is matched to the first tool
            // whose ModuleID equals the property name. For example, a property named X sets the
            // Title of the tool with ModuleID "X". Tools with no matching property keep their
            // server titles.
            foreach (PropertyInfo prop in toolLocaleProps)
            {
                // IsAssignableFrom accepts MCToolLocaleBase itself and any derived type.
                if (!typeof(MCToolLocaleBase).IsAssignableFrom(prop.PropertyType))
                    continue;

                MCToolLocaleBase? toolLocale = prop.GetValue(locale) as MCToolLocaleBase;
                Tool? toolModel = tools.Where(t => t.ModuleID == prop.Name).FirstOrDefault();
                if (toolModel is not null && toolLocale is not null)
                {
                    toolModel.Title = toolLocale.TITLE;
                }
            }
        }

        /// <summary>
        /// Ejecuta una acción en el hilo de UI del plugin.
        /// Si no hay dispatcher o ya estamos en el hilo de UI, la llama directamente;
        /// en llamadas desde hilos de fondo, la delega al dispatcher.
        /// </summary>
        private async Task InvokeToolActionAsync(Action action)
        {
            IMCDispatcher? dispatcher = MCContext.APPINSTANCE?.USERINTERFACE?.Dispatcher;

            // The action runs inline when already on the UI thread, or on the caller's thread when
            // no dispatcher exists.
            if (dispatcher is null || dispatcher.CheckAccess())
            {
                action();
                return;
            }

            await dispatcher.InvokeAsync(action);
        }

        /// <summary>
        /// Ejecuta una función en el hilo de UI del plugin y devuelve su resultado.
        /// </summary>
        private async Task<T> InvokeToolFuncAsync<T>(Func<T> action)
        {
            IMCDispatcher? dispatcher = MCContext.APPINSTANCE?.USERINTERFACE?.Dispatcher;

            if (dispatcher is null || dispatcher.CheckAccess())
            {
                return action();
            }

            // The dispatcher's result is passed back to the caller.
            return await dispatcher.InvokeAsync(action);
        }

        #region external
        /// <summary>
        /// Ejecuta la petición recibida de un plugin
        /// </summary>
        public async Task<object?> Request(MCExecutionRequest data)
        {
            // Takes the first executer entry whose tool ID equals the requested ID.
            MCEToolData? toolData = executerObj.ToolsData.Where(toolD => toolD.toolExecuteInstance.ToolData.ID == data.ToolID).FirstOrDefault();
            if (toolData == null)
            {
                // A tool that is in storage but not yet in the executer is loaded here, and the
                // lookup is repeated. If it is still missing, toolData stays null and the ID-bound
                // cases break.
                Tool? deferredTool = StorageManager.Instance.TOOLS.Content.Where(t => t.ID == data.ToolID).FirstOrDefault();
                if (deferredTool is not null)
                {
                    executerObj.LoadAndUpdateToolConfig(deferredTool);
                    toolData = executerObj.ToolsData.Where(toolD => toolD.toolExecuteInstance.ToolData.ID == data.ToolID).FirstOrDefault();
                }
            }

            // Every case that breaks falls through to the final plain object. An unknown tool
            // therefore yields an object, not null or an exception.
            switch (data.Type)
            {
                case ExecutionRequestType_e.Load:
                {
                    if (toolData == null)
                    {
                        break;
                    }

                        // Passes the app instance's SWInstance to the tool's Load on the UI
                        // thread.
                        await InvokeToolActionAsync(() => toolData.toolExecuteInstance.Load(MCContext.APPINSTANCE.SWInstance));
                    break;
                }

                case ExecutionRequestType_e.Execute:
                {
                    if (toolData == null)
                    {
                        break;
                    }

                    // Events stay disabled for the whole run. The finally block re-enables them
                    // even if Execute throws, and the exception still propagates.
                    MCContext.APPINSTANCE?.USERINTERFACE.SOLIDWORKS_EVENTS_STATUS_ENABLED = false;

                    try
                    {
                        await InvokeToolActionAsync(() => toolData.toolExecuteInstance.Execute());
                    }
                    finally
                    {
                        // Collection and pending finalizers complete before events are switched
                        // back on.
                        GC.Collect();
                        GC.WaitForPendingFinalizers();
                        MCContext.APPINSTANCE?.USERINTERFACE.SOLIDWORKS_EVENTS_STATUS_ENABLED = true;
                    }

                    break;
                }

                case ExecutionRequestType_e.SetConfig:
                {
                    // Only an MCEToolConfig payload is applied; any other payload completes with
                    // the plain object.
                    object dataObj = data.Data;
                    if (dataObj is MCEToolConfig tCfg)
                    {
                        if (toolData == null)
                        {
                            break;
                        }

                        await InvokeToolActionAsync(() => toolData!.toolExecuteInstance.SetCurrentConfig(tCfg));
                    }

                    break;
                }

                case ExecutionRequestType_e.FavoriteToggle:
                    // Needs no toolData and works on the ID alone. An ID already in the favourites
                    // list is removed, otherwise it is added, and that call's result is returned.
                    bool isFavourite = (await ToolFavouritesManager.GetAll()).ToList().Contains(data.ToolID);
                    return isFavourite
                        ? await ToolFavouritesManager.Remove(data.ToolID)
                        : await ToolFavouritesManager.Add(data.ToolID);

                case ExecutionRequestType_e.MainView:
                    {
                        if (toolData == null)
                        {
                            break;
                        }

                        // The view object is created on the UI thread and returned as is.
                        object? result = await InvokeToolFuncAsync(() => toolData!.toolExecuteInstance.GetMainView());
                        return result;
                    }

                case ExecutionRequestType_e.Locale:
                    {
                        if (toolData == null)
                        {
                            break;
                        }

                        // Unlike the view cases, GetLocale is called on the current thread, not
                        // through the dispatcher.
                        return toolData!.toolExecuteInstance.GetLocale();
                    }

                case ExecutionRequestType_e.ConsoleView:
                    {
                        if (toolData == null)
                        {
                            break;
                        }

                        object? result = await InvokeToolFuncAsync(() => toolData!.toolExecuteInstance.GetConsoleView());
                        return result;
                    }

                case ExecutionRequestType_e.ConfigView:
                    {
                        if (toolData == null)
                        {
                            break;
                        }

                        // The tool's stored configurations are handed to the config view.
                        object? result = await InvokeToolFuncAsync(() => toolData!.toolExecuteInstance.GetConfigView(toolData.ToolConfigurations));
                        return result;
                    }

                case ExecutionRequestType_e.ChangeTab:
                {
                    object dataObj = data.Data;
                    // The pattern match unboxes the payload; a non-tab payload breaks without
                    // changing anything.
                    if (dataObj is not MCUIToolTab_e tabToChange)
                    {
                        break;
                    }

                    if (toolData == null)
                    {
                        break;
                    }

                    // The tab switch is delegated to the UI ToolController, keyed by the tool's
                    // ID.
                    var changeTabTask = MCContext.APPINSTANCE
                                                ?.USERINTERFACE
                                                .CONTROLLERS_MANAGER
                                                .ToolController
                                                .ChangeToolTab(toolData!.toolExecuteInstance.ToolData.ID, tabToChange);

                    await changeTabTask;

                    break;
                }
            }

            // Default result for every case that does not return its own value.
            return new object();
        }
        #endregion
    }
}
