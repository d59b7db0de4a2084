using System;

namespace SybeTia.CLib.Helpers
{
	/// <summary>
	/// Provides methods for validating whether a given URL is trusted based on protocol, host, and known safe domains.
	/// </summary>
	/// <remarks>The TrustedUrlValidator class helps determine if a URL is safe to use by checking its host
	/// and scheme against a list of trusted domains and allowed protocols. This is useful for preventing Server-Side
	/// Request Forgery (SSRF), open redirects, and other security risks associated with processing user-provided URLs.
	/// All methods are thread-safe and intended for use in applications where external URLs must be validated before
	/// use.</remarks>
	public static class TrustedUrlValidator
	{
		/// <summary>
		/// Determines whether the specified URL is considered trusted based on its scheme and host.
		/// </summary>
		/// <remarks>The method considers URLs with the HTTPS scheme and hosts within the valritor.example or
		/// sybetia.example domains (including their subdomains) as trusted. URLs with the HTTP scheme are only trusted if
		/// they refer to localhost or loopback addresses. Use this method before making requests to external URLs to
		/// mitigate risks such as SSRF or open redirects.</remarks>
		/// <param name="url">The URL to evaluate. Must be an absolute URL with a valid scheme and host.</param>
		/// <returns><see langword="true"/> if the URL uses the HTTP or HTTPS scheme and its host is localhost, a loopback
		/// address, or ends with valritor.example or sybetia.example; otherwise, <see langword="false"/>.</returns>
		public static bool IsTrusted(string url)
		{
			if (string.IsNullOrWhiteSpace(url))
				return false;

			// Relative URLs are rejected, so every accepted value has a scheme and a host.
			if (!Uri.TryCreate(url, UriKind.Absolute, out var uri))
				return false;

			var host = uri.Host.ToLowerInvariant();
			var isHttp = uri.Scheme.Equals(Uri.UriSchemeHttp, StringComparison.OrdinalIgnoreCase);
			var isHttps = uri.Scheme.Equals(Uri.UriSchemeHttps, StringComparison.OrdinalIgnoreCase);

			// Loopback hosts are accepted over both http and https. Every other host must use
			// https.
			if ((isHttp || isHttps) && (host == "localhost" || host == "127.0.0.1" || host == "::1"))
				return true;

			if (!isHttps)
				return false;

			// Subdomains are matched on the suffix with its leading dot, so a host like
			// "xvalritor.example" does not match.
			return
				host.Equals("valritor.example", StringComparison.OrdinalIgnoreCase) ||
				host.EndsWith(".valritor.example", StringComparison.OrdinalIgnoreCase) ||
				host.Equals("sybetia.example", StringComparison.OrdinalIgnoreCase) ||
				host.EndsWith(".sybetia.example", StringComparison.OrdinalIgnoreCase);
		}
	}
}
