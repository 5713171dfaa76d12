// Stand-in for the RS.GE waybill service (WayBillService.asmx, SOAP 1.1 document/literal, namespace
// http://tempuri.org/) as 007_Telbebex's proxy ge.rs.services.WayBills calls it: only the operations
// the program calls (chek_service_user, save_waybill, get_waybill_by_number, get_buyer_waybills,
// get_name_from_tin, get_error_codes). Service users and taxpayers come from the data file; the
// waybills it is sent are kept while it runs and given back to their seller and their buyer.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Net;
using System.Xml;

namespace ExchangeServices
{
    internal sealed class WayBillService
    {
        private const string SoapNs = "http://schemas.xmlsoap.org/soap/envelope/";
        private const string ServiceNs = "http://tempuri.org/";
        private const string XsiNs = "http://www.w3.org/2001/XMLSchema-instance";
        /// <summary>Error codes the answers below give.</summary>
        private const int NotAuthorized = -1, NoWaybill = -2, UnknownWaybill = -3;
        /// <summary>The statuses a waybill has a number in: active and closed.</summary>
        private static readonly string[] NumberedStatuses = { "1", "2" };

        private readonly RsGeData _data;
        private readonly XmlDocument _store = new XmlDocument();
        private readonly List<XmlElement> _waybills = new List<XmlElement>();
        private int _lastWaybillId, _lastGoodId;

        public WayBillService(RsGeData data)
        {
            _data = data;
        }

        public void Handle(HttpListenerContext context)
        {
            if (context.Request.HttpMethod != "POST")
            {
                // A GET gets one line of plain text here, whereas an ASMX service by default
                // answers a GET with an HTML help page that lists its operations.
                ExchangeServer.Reply(context, 200, "text/plain", "RS.GE waybill service stand-in: POST SOAP 1.1 requests here.");
                return;
            }
            var request = new XmlDocument();
            request.LoadXml(ExchangeServer.ReadBody(context.Request));
            var call = request.GetElementsByTagName("Body", SoapNs).OfType<XmlElement>()
                .SelectMany(b => b.ChildNodes.OfType<XmlElement>()).FirstOrDefault();
            if (call == null)
            {
                Fault(context, "soap:Client", "The request has no SOAP body.");
                return;
            }
            // Arguments are matched by local name alone, whatever namespace they carry, whereas
            // ASMX's XmlSerializer binds only parameter elements in the service namespace and
            // treats others as absent.
            var args = call.ChildNodes.OfType<XmlElement>().ToDictionary(e => e.LocalName, e => e);
            var answer = new XmlDocument();
            var response = answer.CreateElement(call.LocalName + "Response", ServiceNs);
            lock (_store)
            {
                // The operation is chosen by the first element in the SOAP body, and the
                // SOAPAction header is ignored, whereas ASMX by default routes a SOAP 1.1 request
                // by its SOAPAction header and faults when that header names no operation.
                switch (call.LocalName)
                {
                    case "chek_service_user":
                        CheckServiceUser(args, response);
                        break;
                    case "save_waybill":
                        Result(response, SaveWaybill(args));
                        break;
                    case "get_waybill_by_number":
                        Result(response, GetWaybillByNumber(args));
                        break;
                    case "get_buyer_waybills":
                        Result(response, GetBuyerWaybills(args));
                        break;
                    case "get_name_from_tin":
                        Result(response, GetNameFromTin(args));
                        break;
                    case "get_error_codes":
                        Result(response, GetErrorCodes(args));
                        break;
                    default:
                        Fault(context, "soap:Client", "The stand-in has no operation " + call.LocalName + ".");
                        return;
                }
            }
            var envelope = answer.CreateElement("soap", "Envelope", SoapNs);
            var body = answer.CreateElement("soap", "Body", SoapNs);
            answer.AppendChild(envelope);
            envelope.AppendChild(body);
            body.AppendChild(response);
            ExchangeServer.Reply(context, 200, "text/xml", answer.OuterXml);
        }

        private static void Fault(HttpListenerContext context, string code, string text)
        {
            var fault = new XmlDocument();
            var envelope = fault.CreateElement("soap", "Envelope", SoapNs);
            var body = fault.CreateElement("soap", "Body", SoapNs);
            var element = fault.CreateElement("soap", "Fault", SoapNs);
            fault.AppendChild(envelope);
            envelope.AppendChild(body);
            body.AppendChild(element);
            element.AppendChild(fault.CreateElement("faultcode")).InnerText = code;
            element.AppendChild(fault.CreateElement("faultstring")).InnerText = text;
            ExchangeServer.Reply(context, 500, "text/xml", fault.OuterXml);
        }

        /// <summary>Puts the operation's result (text or an element) into its XResult element.</summary>
        private static void Result(XmlElement response, object value)
        {
            var document = response.OwnerDocument;
            var result = document.CreateElement(response.LocalName.Replace("Response", "Result"), ServiceNs);
            response.AppendChild(result);
            if (value is XmlElement element)
                result.AppendChild(document.ImportNode(element, true));
            else
                result.InnerText = Convert.ToString(value, CultureInfo.InvariantCulture);
        }

        private static string Text(Dictionary<string, XmlElement> args, string name)
        {
            if (!args.TryGetValue(name, out var element)) return null;
            if (element.GetAttribute("nil", XsiNs) == "true") return null;
            return element.InnerText;
        }

        private RsGeUser User(Dictionary<string, XmlElement> args)
        {
            var su = Text(args, "su");
            var sp = Text(args, "sp");
            return _data.Users.FirstOrDefault(u => u.Su == su && u.Sp == sp);
        }

        private XmlElement Status(int status)
        {
            var result = _store.CreateElement("RESULT");
            result.AppendChild(_store.CreateElement("STATUS")).InnerText = status.ToString(CultureInfo.InvariantCulture);
            return result;
        }

        private static string Child(XmlElement element, string name)
        {
            return element[name]?.InnerText;
        }

        /// <summary>Sets a child's text, adding the child at the end when the waybill has none.</summary>
        private void SetChild(XmlElement element, string name, string value)
        {
            var child = element[name] ?? (XmlElement)element.AppendChild(_store.CreateElement(name));
            child.InnerText = value;
        }

        private void CheckServiceUser(Dictionary<string, XmlElement> args, XmlElement response)
        {
            var user = User(args);
            Result(response, user != null ? "true" : "false");
            var document = response.OwnerDocument;
            response.AppendChild(document.CreateElement("un_id", ServiceNs)).InnerText = (user?.UnId ?? 0).ToString(CultureInfo.InvariantCulture);
            response.AppendChild(document.CreateElement("s_user_id", ServiceNs)).InnerText = (user?.SUserId ?? 0).ToString(CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Keeps a new waybill (ID 0) or replaces the seller's waybill of that ID. The waybill gets
        /// the seller from the service user, its full amount from its goods' amounts; an active or
        /// closed one gets its number.
        /// </summary>
        private XmlElement SaveWaybill(Dictionary<string, XmlElement> args)
        {
            var user = User(args);
            if (user == null) return Status(NotAuthorized);
            if (!args.TryGetValue("waybill", out var sent)) return Status(NoWaybill);
            var source = sent.LocalName == "WAYBILL" ? sent : sent.GetElementsByTagName("WAYBILL").OfType<XmlElement>().FirstOrDefault();
            if (source == null) return Status(NoWaybill);

            var waybill = (XmlElement)_store.ImportNode(source, true);
            int.TryParse(Child(waybill, "ID"), out var id);
            var kept = id > 0 ? _waybills.FirstOrDefault(w => Child(w, "ID") == id.ToString(CultureInfo.InvariantCulture)) : null;
            if (id > 0 && (kept == null || Child(kept, "SELER_UN_ID") != user.UnId.ToString(CultureInfo.InvariantCulture)))
                return Status(UnknownWaybill);
            if (kept == null) id = ++_lastWaybillId;

            SetChild(waybill, "ID", id.ToString(CultureInfo.InvariantCulture));
            SetChild(waybill, "SELER_UN_ID", user.UnId.ToString(CultureInfo.InvariantCulture));
            SetChild(waybill, "SELLER_TIN", user.Tin);
            SetChild(waybill, "SELLER_NAME", Name(user.Tin));
            SetChild(waybill, "S_USER_ID", user.SUserId.ToString(CultureInfo.InvariantCulture));
            SetChild(waybill, "CREATE_DATE", kept != null ? Child(kept, "CREATE_DATE") : DateTime.Now.ToString("s", CultureInfo.InvariantCulture));
            var number = kept != null ? Child(kept, "WAYBILL_NUMBER") : null;
            if (string.IsNullOrEmpty(number) && NumberedStatuses.Contains(Child(waybill, "STATUS")))
                number = id.ToString("D10", CultureInfo.InvariantCulture);
            if (!string.IsNullOrEmpty(number)) SetChild(waybill, "WAYBILL_NUMBER", number);

            var result = Status(0);
            result.AppendChild(_store.CreateElement("ID")).InnerText = id.ToString(CultureInfo.InvariantCulture);
            var goodsResult = result.AppendChild(_store.CreateElement("GOODS_LIST"));
            decimal fullAmount = 0;
            foreach (var good in waybill.GetElementsByTagName("GOODS").OfType<XmlElement>().ToList())
            {
                int.TryParse(Child(good, "ID"), out var goodId);
                if (goodId <= 0) goodId = ++_lastGoodId;
                SetChild(good, "ID", goodId.ToString(CultureInfo.InvariantCulture));
                var line = goodsResult.AppendChild(_store.CreateElement("GOODS"));
                line.AppendChild(_store.CreateElement("ID")).InnerText = goodId.ToString(CultureInfo.InvariantCulture);
                line.AppendChild(_store.CreateElement("ERROR")).InnerText = "0";
                decimal.TryParse(Child(good, "AMOUNT"), NumberStyles.Number, CultureInfo.InvariantCulture, out var amount);
                fullAmount += amount;
            }
            SetChild(waybill, "FULL_AMOUNT", fullAmount.ToString(CultureInfo.InvariantCulture));

            if (kept != null) _waybills.Remove(kept);
            _waybills.Add(waybill);
            return result;
        }

        private bool MayRead(RsGeUser user, XmlElement waybill)
        {
            return Child(waybill, "SELER_UN_ID") == user.UnId.ToString(CultureInfo.InvariantCulture)
                || (!string.IsNullOrEmpty(user.Tin) && Child(waybill, "BUYER_TIN") == user.Tin);
        }

        private XmlElement GetWaybillByNumber(Dictionary<string, XmlElement> args)
        {
            var user = User(args);
            if (user == null) return Status(NotAuthorized);
            var number = Text(args, "waybill_number");
            var waybill = _waybills.FirstOrDefault(w => !string.IsNullOrEmpty(number) && Child(w, "WAYBILL_NUMBER") == number && MayRead(user, w));
            return waybill ?? Status(UnknownWaybill);
        }

        /// <summary>
        /// The numbered waybills whose buyer is the service user's taxpayer, by the filters given. A
        /// date filter passes a waybill that has no such date (an open waybill has no close date).
        /// </summary>
        private XmlElement GetBuyerWaybills(Dictionary<string, XmlElement> args)
        {
            var user = User(args);
            if (user == null) return Status(NotAuthorized);
            var list = _store.CreateElement("WAYBILL_LIST");
            foreach (var waybill in _waybills)
            {
                if (string.IsNullOrEmpty(user.Tin) || Child(waybill, "BUYER_TIN") != user.Tin) continue;
                if (string.IsNullOrEmpty(Child(waybill, "WAYBILL_NUMBER"))) continue;
                if (!InList(Text(args, "itypes"), Child(waybill, "TYPE"))) continue;
                if (!InList(Text(args, "statuses"), Child(waybill, "STATUS"))) continue;
                if (!Equal(Text(args, "seller_tin"), Child(waybill, "SELLER_TIN"))) continue;
                if (!Equal(Text(args, "car_number"), Child(waybill, "CAR_NUMBER"))) continue;
                if (!Equal(Text(args, "driver_tin"), Child(waybill, "DRIVER_TIN"))) continue;
                if (!Equal(Text(args, "waybill_number"), Child(waybill, "WAYBILL_NUMBER"))) continue;
                if (!InRange(args, "begin_date", Child(waybill, "BEGIN_DATE"))) continue;
                if (!InRange(args, "create_date", Child(waybill, "CREATE_DATE"))) continue;
                if (!InRange(args, "delivery_date", Child(waybill, "DELIVERY_DATE"))) continue;
                if (!InRange(args, "close_date", Child(waybill, "CLOSE_DATE"))) continue;
                list.AppendChild(waybill.CloneNode(true));
            }
            return list;
        }

        private static bool Equal(string filter, string value)
        {
            return string.IsNullOrEmpty(filter) || string.Equals(filter.Trim(), value?.Trim(), StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>A list such as ",1,2," or "1,2".</summary>
        private static bool InList(string filter, string value)
        {
            if (string.IsNullOrWhiteSpace(filter)) return true;
            return filter.Split(',').Select(s => s.Trim()).Contains(value?.Trim());
        }

        /// <summary>X_s and X_e bound the day of a date; an end date counts its whole day.</summary>
        private static bool InRange(Dictionary<string, XmlElement> args, string name, string value)
        {
            if (!DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, out var date)) return true;
            var start = Text(args, name + "_s");
            var end = Text(args, name + "_e");
            if (!string.IsNullOrEmpty(start) && date < XmlConvert.ToDateTime(start, XmlDateTimeSerializationMode.Unspecified).Date) return false;
            if (!string.IsNullOrEmpty(end) && date >= XmlConvert.ToDateTime(end, XmlDateTimeSerializationMode.Unspecified).Date.AddDays(1)) return false;
            return true;
        }

        private string Name(string tin)
        {
            return _data.Taxpayers.FirstOrDefault(t => t.Tin == tin)?.Name ?? string.Empty;
        }

        /// <summary>The taxpayer's name; empty for an unknown TIN or a service user not known.</summary>
        private string GetNameFromTin(Dictionary<string, XmlElement> args)
        {
            if (User(args) == null) return string.Empty;
            return Name(Text(args, "tin"));
        }

        private XmlElement GetErrorCodes(Dictionary<string, XmlElement> args)
        {
            if (User(args) == null) return Status(NotAuthorized);
            var codes = _store.CreateElement("ERROR_CODES");
            foreach (var code in _data.ErrorCodes)
            {
                var element = codes.AppendChild(_store.CreateElement("ERROR_CODE"));
                element.AppendChild(_store.CreateElement("ID")).InnerText = code.Id;
                element.AppendChild(_store.CreateElement("TEXT")).InnerText = code.Text;
                element.AppendChild(_store.CreateElement("TYPE")).InnerText = code.Type;
            }
            return codes;
        }
    }
}
