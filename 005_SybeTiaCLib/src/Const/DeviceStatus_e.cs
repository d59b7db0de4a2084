using System;

namespace SybeTia.CLib.Const
{
	/// <summary>
	/// Defines the different possible states for a device, including availability, authentication, and operational status.
	/// </summary>
	/// <remarks>Use the DeviceStatus_e enumeration to represent the current state of a device in scenarios
	/// such as device management, monitoring, or provisioning. Each value describes a distinct operational or
	/// authentication condition, which can be used to track, restrict, or update device behavior accordingly. 
	/// - Offline: The device is unavailable or not connected.
	/// - Guest: The device is authenticated as a guest user with limited access.
	/// - Active: The device is fully authenticated and operational.
	/// - Inactive: The device is not currently active or engaged.
	/// - Blocked: The device is restricted and cannot perform operations.
	/// - Obsolete: The device is no longer in use.
	/// This enumeration supports granular status tracking and security control for devices within an application or platform.</remarks>
	public enum DeviceStatus_e
	{
		/// <summary>
		/// Every value is a single bit, so they can be combined bitwise even without [Flags]. No
		/// member is 0, so default(DeviceStatus_e) has no name.
		/// </summary>
		OFFLINE = 1,
		GUEST = 2,
		ACTIVE = 4,
		INACTIVE = 8,
		BLOCKED = 16,
		UNDEFINED_2 = 32,
		UNDEFINED_3 = 64,
		OBSOLETE = 128,
		UNDEFINED_4 = 256,
		NeedLicense = 512,
		CustomLicense = 1024,
		FullLicensed = 2048
	}
}
