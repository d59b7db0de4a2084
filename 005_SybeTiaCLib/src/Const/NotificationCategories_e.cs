namespace SybeTia.CLib.Const
{
	/// <summary>
	/// Import config as app local variable color theme based on the category of the notification.
	/// </summary>
	public enum NotificationCategories_e
	{
		/// <summary>
		/// Each member needs a colour in GeneralsBase.NotificationCategoryColors, or looking it up
		/// will throw.
		/// </summary>
		SYSTEM = 0,
		MAINTANCE_EXPIRATION = 1,
		MARKETING = 2,
		WARNING = 3,
		NEWS = 4,
		ISSUES = 5
	}
}
