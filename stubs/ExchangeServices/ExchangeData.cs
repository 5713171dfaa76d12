// The accounts the stand-in services know (part of the RS.GE waybill, Melsatix and token
// stand-ins): read once from the data file, a JSON object with the parts "rsge" and "melsatix".
using System.Collections.Generic;
using System.IO;
using Newtonsoft.Json;

namespace ExchangeServices
{
    public sealed class ExchangeData
    {
        public RsGeData RsGe { get; set; } = new RsGeData();
        public MelsatixData Melsatix { get; set; } = new MelsatixData();

        public static ExchangeData Load(string file)
        {
            if (string.IsNullOrEmpty(file) || !File.Exists(file)) return new ExchangeData();
            return JsonConvert.DeserializeObject<ExchangeData>(File.ReadAllText(file)) ?? new ExchangeData();
        }
    }

    public sealed class RsGeData
    {
        /// <summary>Service users (su/sp), each acting for one taxpayer.</summary>
        public List<RsGeUser> Users { get; set; } = new List<RsGeUser>();
        /// <summary>Taxpayers by TIN, for get_name_from_tin.</summary>
        public List<RsGeTaxpayer> Taxpayers { get; set; } = new List<RsGeTaxpayer>();
        public List<RsGeErrorCode> ErrorCodes { get; set; } = new List<RsGeErrorCode>();
    }

    public sealed class RsGeUser
    {
        public string Su { get; set; }
        public string Sp { get; set; }
        public int UnId { get; set; }
        public int SUserId { get; set; }
        public string Tin { get; set; }
    }

    public sealed class RsGeTaxpayer
    {
        public string Tin { get; set; }
        public string Name { get; set; }
    }

    public sealed class RsGeErrorCode
    {
        public string Id { get; set; }
        public string Text { get; set; }
        public string Type { get; set; }
    }

    public sealed class MelsatixData
    {
        public List<MelsatixUser> Users { get; set; } = new List<MelsatixUser>();
        public List<MelsatixCompany> Companies { get; set; } = new List<MelsatixCompany>();
        /// <summary>Files sent to the companies; fileStatus 0 is new.</summary>
        public List<MelsatixFile> Files { get; set; } = new List<MelsatixFile>();
    }

    public sealed class MelsatixUser
    {
        public string Email { get; set; }
        public string Password { get; set; }
        public string Identificator { get; set; }
        public string SubscriptionPlan { get; set; }
        public int RemainingActions { get; set; }
    }

    public sealed class MelsatixCompany
    {
        public int Id { get; set; }
        public string Eik { get; set; }
        /// <summary>The users who may act for the company.</summary>
        public List<string> Emails { get; set; } = new List<string>();
    }

    public sealed class MelsatixFile
    {
        public int Id { get; set; }
        public int CompanyId { get; set; }
        public string FileName { get; set; }
        public string PartnerName { get; set; }
        public string Extension { get; set; }
        public string FileSize { get; set; }
        public string DataFiles { get; set; }
        public System.DateTime UploadDate { get; set; }
        public string SenderEmail { get; set; }
        public int FileStatus { get; set; }
    }
}
