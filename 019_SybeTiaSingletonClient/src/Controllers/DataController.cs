/*
 * Connects the singleton client to its data, update and toast-notification work. Loading runs
 * under the client's shared session lock. The update check sends a hub message through the
 * client's mediator. The activation handler flattens a toast's argument string into a
 * case-insensitive dictionary, then runs the first matching action: update now, snooze, send a
 * notification answer, open a file, or open a URL. Both URL paths pass the address through
 * TrustedUrlValidator before doing anything.
 */
using Microsoft.Toolkit.Uwp.Notifications;
using SybeTia.CCLib;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SybeTia.CLib.Models;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Text.Json;
using System.Text.Json.Serialization;
using System.Threading.Tasks;

namespace SybeTia.SingletonClient.Controllers {
    /// <summary>
    /// Holds the MCSingletonClient it was built with and works through that client's lock, mediator
    /// and handlers, so it has no state of its own.
    /// </summary>
    class DataController : IMCSingletonClient_DataController {
        public IMCSingletonClient MCClient { get { return _MCSingletonClient; } }
        public MCSingletonClient  _MCSingletonClient { get; set; }
        public DataController(MCSingletonClient mcClient) {
            _MCSingletonClient = mcClient;
        }

        /// <summary>
        /// 加载数据
        /// </summary>
        public async Task<bool> Load() {
            // Takes the client's shared session lock so that loading does not interleave with
            // other lock holders; the finally block releases it on every path, including the
            // catch.
            await _MCSingletonClient._sessionLock.WaitAsync();
            try {
                // The steps run in a fixed order: support path, then sections, then client state.
                // Any exception turns the result into false instead of propagating.
                await _MCSingletonClient.GetOrGenerateSupportPath();

                await _MCSingletonClient.GetSections();

                bool loadClientState = await _MCSingletonClient.LoadClient();
                return loadClientState;
            } catch {
                return false;
            } finally {
                _MCSingletonClient._sessionLock.Release();
            }
        }

        /// <summary>
        /// Asks the hub for the newest version of the chosen update type; the answer
        /// (version:checkForUpdates:response) comes back to the singleton client.
        /// </summary>
        public async Task CheckForUpdates() {
            var request = new SybeTia.Arauto.SharedLib.ArautoMessage {
                SenderName = "SingletonClient",
                EventName = "version:checkForUpdates"
            };
            // The filter carries exactly one type, the UpdateType value read from the registry at
            // call time.
            request.SetContent(new GetVersionRequestFilter { FilterTypes = [RegManager.GetPropValue<MCVersionType_e>(MCRegKey_e.UpdateType)] });
            await _MCSingletonClient._mediator.SendToArautoAsync(request);
        }

        /// <summary>
        /// 获取通知被用户响应时进程如何对应的方法
        /// </summary>
        /// <returns></returns>
        public OnActivated GetOnActivated() {
            return (toastArgs) => {
                // Keys are matched case-insensitively, so "updateaction" finds the "UpdateAction"
                // entry.
                Dictionary<string, string> parsedArgs = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                string rawArgs = toastArgs.Argument ?? string.Empty;
                // The decoded form is used only by the fallback, to test for an absolute URI;
                // key/value parsing works on the raw string.
                string decodedArgs = string.IsNullOrWhiteSpace(rawArgs) ? string.Empty : Uri.UnescapeDataString(rawArgs);

                // Primary parse (official parser handles query-style arguments).
                try {
                    var parsed = ToastArguments.Parse(rawArgs);
                    foreach (var kv in parsed) {
                        parsedArgs[kv.Key] = Uri.UnescapeDataString(kv.Value ?? string.Empty);
                    }
                } catch (Exception) {
                    // Fallback logic below handles non-key/value and URL payloads.
                }

                // Fallback for raw trusted URL arguments or malformed/non-standard argument payloads.
                if (parsedArgs.Count == 0 && !string.IsNullOrWhiteSpace(decodedArgs)) {
                    // The fallback runs only when the primary parser produced no entries. A string
                    // that decodes to an absolute URI is stored whole under TrustedUrl. Anything
                    // else is split on '&' before unescaping, so an encoded '&' inside a value
                    // does not split it. For example, "a=1&b" yields a="1" and b="". A repeated
                    // key keeps its last value.
                    if (Uri.TryCreate(decodedArgs, UriKind.Absolute, out _)) {
                        parsedArgs["TrustedUrl"] = decodedArgs;
                    } else {
                        string[] parts = rawArgs.Split('&', StringSplitOptions.RemoveEmptyEntries);
                        foreach (var part in parts) {
                            string decodedPart = Uri.UnescapeDataString(part);
                            // The split uses the first '=', so "k=x=y" yields key "k" and value
                            // "x=y".
                            int eq = decodedPart.IndexOf('=');
                            if (eq < 0) {
                                parsedArgs[decodedPart] = string.Empty;
                                continue;
                            }

                            string key = decodedPart.Substring(0, eq);
                            string val = decodedPart.Substring(eq + 1);
                            parsedArgs[key] = val;
                        }
                    }
                }

                // Dispatch order is UpdateAction, then Action=Answer, FilePath, TrustedUrl and
                // BrowserUrl. The first match returns. An UpdateAction value other than Now,
                // Schedule or Later falls through to the later checks.
                if (parsedArgs.TryGetValue("UpdateAction", out var payloadAction)) {
                    if (string.Equals(payloadAction, "Now", StringComparison.OrdinalIgnoreCase)) {
                        _ = RegManager.GetPropValue<MCVersionType_e>(MCRegKey_e.UpdateType);

                        var updateMessage = new SybeTia.Arauto.SharedLib.ArautoMessage {
                            SenderName = "SingletonClient",
                            EventName = "version:updatenow"
                        };
                        // Fire-and-forget: the handler returns without awaiting the update or
                        // seeing its errors.
                        _ = _MCSingletonClient.HandleUpdateNowAsync(updateMessage);
                        return;
                    }

                    if (string.Equals(payloadAction, "Schedule", StringComparison.OrdinalIgnoreCase)) {
                        // ScheduledFor takes precedence over SnoozeMinutes. For example,
                        // SnoozeMinutes="30" snoozes for 30 minutes, while "0", "-5" or unparsable
                        // text falls to the one-hour default.
                        if (parsedArgs.TryGetValue("ScheduledFor", out var scheduledFor) && DateTime.TryParse(scheduledFor, out var scheduledAt)) {
                            SettingsManager.RecordSnoozeUntil(scheduledAt);
                            return;
                        }

                        if (parsedArgs.TryGetValue("SnoozeMinutes", out var snoozeMinutesText) && int.TryParse(snoozeMinutesText, out var snoozeMinutes) && snoozeMinutes > 0) {
                            SettingsManager.RecordSnooze(TimeSpan.FromMinutes(snoozeMinutes));
                            return;
                        }

                        SettingsManager.RecordSnooze(TimeSpan.FromHours(1));
                        return;
                    }

                    // Later follows the same minutes rule as Schedule but ignores ScheduledFor.
                    if (string.Equals(payloadAction, "Later", StringComparison.OrdinalIgnoreCase)) {
                        if (parsedArgs.TryGetValue("SnoozeMinutes", out var snoozeMinutesText) && int.TryParse(snoozeMinutesText, out var snoozeMinutes) && snoozeMinutes > 0) {
                            SettingsManager.RecordSnooze(TimeSpan.FromMinutes(snoozeMinutes));
                            return;
                        }

                        SettingsManager.RecordSnooze(TimeSpan.FromHours(1));
                        return;
                    }
                }

                if (parsedArgs.TryGetValue("Action", out var actionType) && string.Equals(actionType, "Answer", StringComparison.OrdinalIgnoreCase)) {
                    _ = HandleNotificationAnswerAsync(parsedArgs);
                    return;
                }

                // Only a path that currently exists is launched. Shell execution opens it with its
                // associated application.
                if (parsedArgs.TryGetValue("FilePath", out var path) && File.Exists(path)) {
                    Process.Start(new ProcessStartInfo(path) { UseShellExecute = true });
                    return;
                }

                if (parsedArgs.TryGetValue("TrustedUrl", out var trustedUrl)) {
                    OpenTrustedUrl(trustedUrl);
                    return;
                }

                // Last branch: if no key matched, the activation does nothing.
                if (parsedArgs.TryGetValue("BrowserUrl", out var browserUrl)) {
                    OpenBrowserUrl(browserUrl);
                }
            };
        }

        private static void OpenTrustedUrl(string? trustedUrl) {
            // A URL the validator rejects is silently dropped.
            if (!TrustedUrlValidator.IsTrusted(trustedUrl)) {
                return;
            }

            try {
                // The in-process view is preferred when the service exposes one. Otherwise, or if
                // opening throws, the AppInnerView app is started with the URL as its argument.
                var appInnerView = MCContext.SERVICE?.APPINNERVIEW;
                if (appInnerView != null) {
                    appInnerView.OpenNewIndowWindow(trustedUrl!);
                    return;
                }

                _ = ExeManager.ExecuteAppByName("AppInnerView", null, [trustedUrl!]);
            } catch (Exception) {
                _ = ExeManager.ExecuteAppByName("AppInnerView", null, [trustedUrl!]);
            }
        }

        private static void OpenBrowserUrl(string? browserUrl) {
            if (!TrustedUrlValidator.IsTrusted(browserUrl)) {
                return;
            }

            try {
                // Shell execution hands the URL to the system's default handler. Launch failures
                // are swallowed.
                Process.Start(new ProcessStartInfo {
                    FileName = browserUrl,
                    UseShellExecute = true
                });
            } catch (Exception) {
                // ignore
            }
        }

        private async Task HandleNotificationAnswerAsync(Dictionary<string, string> parsedArgs) {
            // Nothing is sent unless Identifier parses as a Guid and Answer is non-blank.
            if (!parsedArgs.TryGetValue("Identifier", out var id) || !Guid.TryParse(id, out var identifier)) {
                return;
            }

            if (!parsedArgs.TryGetValue("Answer", out var answer) || string.IsNullOrWhiteSpace(answer)) {
                return;
            }

            try {
                var request = new NotificationAnswerRequest {
                    Identifier = identifier,
                    Answer = answer
                };
                // Errors are swallowed because the caller discards this task, so they would
                // otherwise go unobserved.
                await _MCSingletonClient.SendNotificationAnswer(request);
            } catch (Exception) {
                // ignore
            }
        }
    }
}
