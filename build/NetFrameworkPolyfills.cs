// Back-ports of newer BCL members that the served Polyfill package lacks, for net48.
static class NetFrameworkPolyfills
{
    extension(System.Enum)
    {
        public static string? GetName<TEnum>(TEnum value) where TEnum : struct, System.Enum =>
            System.Enum.GetName(typeof(TEnum), value);

        public static bool TryParse(System.Type enumType, string? value, out object? result)
        {
            try { result = System.Enum.Parse(enumType, value ?? string.Empty); return true; }
            catch (System.ArgumentException) { result = null; return false; }
        }
    }
}
