/*
 * Defines the message envelope and the reply type used by the mediator, plus the catalogue of
 * event name strings. A message carries its payload as JSON text. SetContent serializes any object
 * into JSONPayload, and GetContent<T> parses it back, returning default instead of throwing when
 * the text is empty or can't be read as T. CreateVariation builds a follow-up message in the same
 * context. Each mediator outcome is an ArautoMediatorResponse built through Ok or Error.
 */
using System;
using Newtonsoft.Json;

namespace SybeTia.Arauto.SharedLib
{
    /// <summary>
    /// Outcome of a mediator call: Success decides whether Data or ErrorMessage is the meaningful
    /// field.
    /// </summary>
    public class ArautoMediatorResponse
    {
        public bool Success { get; set; }
        public object? Data { get; set; }
        public string? ErrorMessage { get; set; }
        public string? RequestId { get; set; }
        /// <summary>
        /// Stamped in UTC when the object is created; init lets an object initializer replace it,
        /// but nothing can change it afterwards.
        /// </summary>
        public DateTime Timestamp { get; init; } = DateTime.UtcNow;

        /// <summary>
        /// Both arguments are optional, so Ok() alone yields a success with no data and no request
        /// id.
        /// </summary>
        public static ArautoMediatorResponse Ok(object? data = null, string? requestId = null)
        {
            return new ArautoMediatorResponse { Success = true, Data = data,RequestId = requestId };
        }
        /// <summary>
        /// Leaves Data null and copies the given request id, if any.
        /// </summary>
        public static ArautoMediatorResponse Error(string error, string? requestId = null)
        {
            return new ArautoMediatorResponse { Success = false, ErrorMessage = error, RequestId = requestId };
        }
        
    }

    /// <summary>
    /// Envelope holding an identity, a sender, a context, an event name and a JSON text payload, so
    /// content of any type fits in one string field.
    /// </summary>
    public class ArautoMessage
    {
        /// <summary>
        /// Each instance gets a fresh Guid unless an initializer supplies one, so a variation never
        /// shares its source's Id.
        /// </summary>
        public Guid Id { get; init; } = Guid.NewGuid();
        public string SenderName { get; init; } = "system";
        /// <summary>
        /// Settable after creation, unlike the init-only fields; CreateVariation copies it, so
        /// follow-up messages keep the same reference.
        /// </summary>
        public string ContextReference { get; set; } = string.Empty;
        public string EventName { get; init; } = "generic";
        public string JSONPayload { get; set; } = string.Empty;
        public DateTime SentAt { get; init; } = DateTime.UtcNow;

        /// <summary>
        /// Returns default(T), which is null for reference types, when the payload is empty or
        /// whitespace, and also when Json.NET throws because the text isn't valid JSON or doesn't
        /// fit T. Callers can't tell these cases apart from a payload that really held null. For
        /// example, a payload of {} read as a class yields an instance with default members, while
        /// the text abc yields null.
        /// </summary>
        public T? GetContent<T>()
        {
            try
            {
                // Whitespace-only text such as two spaces counts as empty here, so it is never
                // handed to the parser.
                if (string.IsNullOrEmpty(JSONPayload) || string.IsNullOrWhiteSpace(JSONPayload))
                    return default;
                return JsonConvert.DeserializeObject<T>(JSONPayload);
            }
            catch
            {
                return default;
            }
        }

        /// <summary>
        /// Overwrites any previous payload. Json.NET writes a null argument as the text null, which
        /// GetContent later turns back into default.
        /// </summary>
        public void SetContent(object content)
        {
            JSONPayload = JsonConvert.SerializeObject(content);
        }
        /// <summary>
        /// Only ContextReference is carried over; Id and SentAt are new. The content is serialized
        /// even when null, so the payload becomes the text null, unlike the constructor, which
        /// leaves it empty.
        /// </summary>
        public ArautoMessage CreateVariation(string SenderName, string EventName, object? Content = null)
        {
            var variation = new ArautoMessage
            {
                SenderName = SenderName ?? "system",
                ContextReference = this.ContextReference,
                EventName = EventName
            };
            variation.SetContent(Content);
            return variation;
        }
        /// <summary>
        /// Keeps every property default; object initializers, including the one in CreateVariation,
        /// go through this constructor.
        /// </summary>
        public ArautoMessage() { }
        /// <summary>
        /// Serializes Content only when it isn't null, so a message built without content keeps an
        /// empty payload, which GetContent reads as default.
        /// </summary>
        public ArautoMessage(object sender, string EventName, object? Content = null)
        {
            SenderName = "sender";
            this.EventName = EventName;
            if (Content != null)
            {
                SetContent(Content);
            }
        }

        /// <summary>
        /// Names are joined with colons: the domain name, then the action, then, for replies, the
        /// response suffix. For example, Blog.GetAll_Response is "blog:getAll:response". As consts,
        /// the values are copied into any calling assembly at its compile time, so a changed value
        /// reaches callers only after they are rebuilt.
        /// </summary>
        public class EventNames
        {
            /// <summary>
            /// Private, so it appears only inside these concatenations and isn't exposed as a name
            /// of its own.
            /// </summary>
            private const string Response_Name_Suffix = "response";

            /// <summary>
            /// Matches the default SenderName of a new message.
            /// </summary>
            public const string System = "system";
            public class Generic
            {
                public const string Name = "generic";
                /// <summary>
                /// Value is "generic:heartbeat"; the bare Name equals the default EventName of a
                /// new message.
                /// </summary>
                public const string Heartbeat = Name + ":heartbeat";
            }
            public class Service
            {
                public const string Name = "service";
                public const string ConnectionStatusChanged = Name + ":connectionStatusChanged";
            }
            public class Blog
            {
                public const string Name = "blog";
                public const string GetAll = Name + ":getAll";
                public const string GetAll_Response = Name + ":getAll:" + Response_Name_Suffix;
                public const string Updated = Name + ":updated";
            }
            public class License
            {
                public const string Name = "license";
                public const string GetOwn = Name + ":getOwn";
                public const string GetOwn_Response = Name + ":getOwn:" + Response_Name_Suffix;
                public const string Updated = Name + ":updated";
            }
            public class Training
            {
                public const string Name = "training";
                public const string GetAll = Name + ":getAll";
                public const string GetAll_Response = Name + ":getAll:" + Response_Name_Suffix;
                public const string Updated = Name + ":updated";
            }
            public class Webinar
            {
                public const string Name = "webinar";
                public const string GetAll = Name + ":getAll";
                public const string GetAll_Response = Name + ":getAll:" + Response_Name_Suffix;
                public const string Updated = Name + ":updated";
            }
            public class Issue
            {
                public const string Name = "issue";
                public const string GetAll = Name + ":getAll";
                public const string GetAll_Response = Name + ":getAll:" + Response_Name_Suffix;
                public const string NotListedProducts = Name + ":notListedProducts";
                public const string NotListedProducts_Response = Name + ":notListedProducts:" + Response_Name_Suffix;
                public const string Own = Name + ":own";
                public const string Own_Response = Name + ":own:" + Response_Name_Suffix;
                public const string CreateRequest = Name + ":createRequest";
                public const string CreateRequest_Response = Name + ":createRequest:" + Response_Name_Suffix;
                public const string New = Name + ":new";
                public const string Updated = Name + ":updated";
            }
            public class Chat
            {
                public const string Name = "chat";
                /// <summary>
                /// Value is "chat:getAll"; unlike most domains here, it has no matching response
                /// name.
                /// </summary>
                public const string getAll = Name + ":getAll";
                public const string SendMessage = Name + ":sendMessage";
                public const string MessageReceived = Name + ":messageReceived";
            }
            public class Post
            {
                public const string Name = "post";
                public const string GetAll = Name + ":getAll";
                public const string GetAll_Response = Name + ":getAll:" + Response_Name_Suffix;
                public const string GetReactions = Name + ":getReactions";
                public const string GetReactions_Response = Name + ":getReactions:" + Response_Name_Suffix;
                public const string React = Name + ":react";
                public const string React_Response = Name + ":react:" + Response_Name_Suffix;
                public const string Updated = Name + ":updated";
            }
            public class User
            {
                public const string Name = "user";
                public const string Load = Name + ":load";
                public const string GetAll = Name + ":getAll";
                public const string SessionRenew = Name + ":sessionRenew";
                public const string GetAll_Response = Name + ":getAll:" + Response_Name_Suffix;
                /// <summary>
                /// Value is "user:load:response", the Load name plus the response suffix.
                /// </summary>
                public const string StatusUpdate = Name + ":load:" + Response_Name_Suffix;
            }
            public class Device
            {
                public const string Name = "device";
                public const string Load = Name + ":load";
                public const string Load_Response = Name + ":load:" + Response_Name_Suffix;
                public const string SessionRenew = Name + ":sessionRenew";
                /// <summary>
                /// Value is "device:GetAll" with a capital G; its reply is
                /// "device:GetAll:response".
                /// </summary>
                public const string GetAll = Name + ":GetAll";
                public const string GetAll_Response = Name + ":GetAll:" + Response_Name_Suffix;
                public const string StatusUpdate = Name + ":statusUpdate";
            }
            public class Section
            {
                public const string Name = "section";
                public const string Load = Name + ":load";
                /// <summary>
                /// Same pieces as the other names, giving "section:appLoad"; its reply is
                /// "section:appLoad:response".
                /// </summary>
                public const string AppLoad = Name + ":" + "appLoad";
                public const string Load_Response = Name + ":load:" + Response_Name_Suffix;
                public const string AppLoad_Response = Name + ":" + "appLoad" + ":" + Response_Name_Suffix;
            }
            public class Tool
            {
                public const string Name = "tool";
                public const string GetOwn = Name + ":getOwn";
                public const string Updated = Name + ":updated";
                public const string GetOwn_Response = Name + ":getOwn:" + Response_Name_Suffix;
            }
            public class Solution
            {
                public const string Name = "solution";
                public const string GetAll = Name + ":getAll";
                public const string GetAll_Response = Name + ":getAll:" + Response_Name_Suffix;
            }
            public class Notification
            {
                public const string Name = "notification";
                public const string Fetch = Name + ":fetch";
                public const string New = Name + ":new";
            }
            public class Version
            {
                public const string Name = "version";
                public const string GetAll = Name + ":getAll";
                public const string GetAll_Response = Name + ":getAll:" + Response_Name_Suffix;
                public const string CheckForUpdates = Name + ":checkForUpdates";
                public const string CheckForUpdates_Response = Name + ":checkForUpdates:" + Response_Name_Suffix;
                /// <summary>
                /// Value is "version:updatenow", all lowercase; the reply appends ":response".
                /// </summary>
                public const string UpdateNow = Name + ":updatenow";
                public const string UpdateNow_Response = Name + ":updatenow" + ":" + Response_Name_Suffix;
                public const string UpdateInProgress = Name + ":updateInProgress";
            }
            public class Locales
            {
                public const string Name = "locales";
                public const string GetAll = Name + ":getAll";
                public const string GetAll_Response = Name + ":getAll:" + Response_Name_Suffix;
            }
            public class Log
            {
                public const string Name = "log";
                /// <summary>
                /// Value is "log:submit"; no response name is defined for it.
                /// </summary>
                public const string Submit = Name + ":submit";
            }
        }
    }
}
