using SybeTia.CLib.Const;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using Colors = System.Drawing.Color;

namespace SybeTia.CLib.Models
{
    /// <summary>
    /// Notification shown to the user. Properties marked NotMapped are not persisted through the
    /// data annotations and exist only at runtime.
    /// </summary>
    public class Notification
    {

        /// <summary>
        /// Uniqued notification internal ID
        /// </summary>
        public Guid Id { get; set; } = Guid.NewGuid();


        /// <summary>
        /// Notification title
        /// </summary>
        [MaxLength(64)]
        public required string Title { get; set; }


        /// <summary>
        /// Notification category
        /// </summary>
        public required NotificationCategories_e Category { get; set; }


        /// <summary>
        /// Notification description
        /// </summary>
        [MaxLength(512)]
        public required string Description { get; set; }


        /// <summary>
        /// Indicate notification importance.
        /// </summary>
        public NotificationImportance_e Importance { get; set; } = NotificationImportance_e.Normal;


        /// <summary>
        /// If notifications is a triggered from a addin xml script, this property will indicate which xml file associated from this notification.     
        /// </summary>
        public string XmlCode { get; set; }


        /// <summary>
        /// True if notification if readed
        /// </summary>
        [NotMapped]
        public bool ItsRead { get; set; }


        /// <summary>
        /// Registry date of current notification
        /// </summary>
        public DateTime RegistryDate { get; set; } = DateTime.Now;


        /// <summary>
        /// Output events results of current notification
        /// </summary>
        [NotMapped]
        public List<NotificationActionEvent> ActionEvents { get; set; } = [];


        /// <summary>
        /// Indexes a dictionary by Category. A category without an entry throws
        /// KeyNotFoundException every time this property is read.
        /// </summary>
        [NotMapped]
        public Colors CategoryColor => Helpers.GeneralsBase.NotificationCategoryColors[this.Category];
    }
}
