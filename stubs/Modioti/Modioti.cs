// Stand-in for the licence library Modioti that ALWAYS REFUSES: it never finds a licence, every check answers not licensed / zero count, and every install, import, export or request fails.
using System;
using System.Collections.Generic;

namespace Modioti
{
    public enum ValueOperation { EqualTo, Add }

    public class LicenseValue<T>
    {
        public T Value { get; }
        public ValueOperation Operation { get; }
    }

    public class LicenseResponse
    {
        public Guid LicenseID => Guid.Empty;
        public string LicenseType => "";
        public string CompanyName => "";
        public string ContactName => "";
        public string ContactPhone => "";
        public string ContactEmail => "";
        public Dictionary<string, LicenseValue<string>> StringValue { get; } = new Dictionary<string, LicenseValue<string>>();
        public Dictionary<string, LicenseValue<DateTime>> DateValue { get; } = new Dictionary<string, LicenseValue<DateTime>>();
        public Dictionary<string, LicenseValue<ulong>> ULongValue { get; } = new Dictionary<string, LicenseValue<ulong>>();
    }

    public class LongValues
    {
        public long this[string name, bool inherit, bool create] { get => 0; set => throw Dmett.Refused(); }
    }

    public class Dmett
    {
        internal static Exception Refused() => new InvalidOperationException("No licence: this licence library is a stand-in that always refuses.");

        public Dmett(string company, string product) { }
        public LicenseResponse GetCurrentLicense() => new LicenseResponse();
        public string GetHostKey() => "";
        public long MaxCount { get => 0; set => throw Refused(); }
        public ulong ULongValue(string name, bool inherit) => 0;
        public LongValues LongValue { get; } = new LongValues();
        public (bool, string) ValidateHostKey(string hostKey) => (false, Refused().Message);
        public string CreateRequest(string company, string contactName, string contactEmail, string contactPhone, (string, string)[] values) => throw Refused();
        public LicenseResponse CrackLicense(string license) => throw Refused();
        public LicenseResponse CrackExport(string export) => throw Refused();
        public void SetLicense(string license) => throw Refused();
        public void ImportLicense(string export) => throw Refused();
        public string ExportLicense(string hostKey) => throw Refused();
        public string ExportLicenseQuantity(string hostKey, (string, long)[] values) => throw Refused();
        public void DeleteValue(string name) { }
    }

    public static class Utils
    {
        public static DateTime GetValidatedCurrentDate() => DateTime.MaxValue;
    }
}
