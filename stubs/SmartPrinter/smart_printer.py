#!/usr/bin/env python3
"""Stand-in for the smart printer, the fiscal printer service that 007_Telbebex reaches over HTTP
(WarehousePro.PrintToSmartPrinter at the setting SmartPrinterAddress). No device prints here:

  GET  /GetProperty?propertyName=IsConnected|DeviceType|Serial|FMID
       answers the property as the program reads it: a JSON string holding the XML of a Property.
  POST /PostMessage
       takes the XML of a Receipt (receipt, report, pay in/out), records it as it came in a numbered
       file of the records folder and a line in its journal.txt, and answers a ReceiptResult with the
       receipt number, the time, the serial number and the fiscal memory number.

Start:  python3 stubs/SmartPrinter/smart_printer.py --port 4444 --dir /tmp/smart-printer
and set SmartPrinterAddress to http://127.0.0.1:4444 (the program's default).
"""
import argparse
import datetime
import json
import os
import re
import threading
import xml.etree.ElementTree as ET
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qs, urlparse
from xml.sax.saxutils import escape

# The types of the properties, as the program's XmlSerializer names Property(Of T).
PROPERTY_TYPES = {"IsConnected": "Boolean", "DeviceType": "Int32", "Serial": "String", "FMID": "String"}


class SmartPrinter:
    def __init__(self, folder, serial, fmid):
        self.folder = folder
        self.serial = serial
        self.fmid = fmid
        self.lock = threading.Lock()
        os.makedirs(folder, exist_ok=True)

    def property_value(self, name):
        return {"IsConnected": "true", "DeviceType": "0", "Serial": self.serial, "FMID": self.fmid}[name]

    def last_number(self):
        path = os.path.join(self.folder, "last-receipt")
        if not os.path.exists(path):
            return 0
        with open(path) as f:
            return int(f.read().strip() or 0)

    def post(self, body):
        """Records a posted receipt and gives the fields of its ReceiptResult."""
        text = re.sub(r"^\s*<\?xml[^>]*\?>", "", body.decode("utf-8-sig"))
        receipt = ET.fromstring(text)

        def field(name, default="0"):
            value = receipt.findtext(name)
            return value if value not in (None, "") else default

        with self.lock:
            number = self.last_number() + 1
            printed = datetime.datetime.now().replace(microsecond=0)
            with open(os.path.join(self.folder, "%06d.xml" % number), "wb") as f:
                f.write(body)
            with open(os.path.join(self.folder, "journal.txt"), "a", encoding="utf-8") as f:
                f.write("%d %s type %s document %s/%s total %s\n" % (
                    number, printed.isoformat(), field("ReceiptType"), field("Opertype"), field("Acct"), field("Total")))
            with open(os.path.join(self.folder, "last-receipt"), "w") as f:
                f.write(str(number))

        days = (printed - datetime.datetime(1899, 12, 30)).total_seconds() / 86400.0
        return [("Sender", "SmartPrinter"), ("Country", field("Country")), ("ReceiptType", field("ReceiptType")),
                ("Acct", field("Acct")), ("Opertype", field("Opertype")), ("Total", field("Total")),
                ("ECRID", self.serial), ("ReceiptID", str(number)), ("ReceiptDate", printed.isoformat()),
                ("ReceiptOADate", repr(days)), ("ExtendedReportType", field("ExtendedReport/Report")),
                ("FMID", self.fmid)]


def answer_xml(root, fields):
    inner = "".join("<%s>%s</%s>" % (name, escape(value), name) for name, value in fields)
    return '<?xml version="1.0" encoding="utf-8"?><%s>%s</%s>' % (root, inner, root)


class Handler(BaseHTTPRequestHandler):
    printer = None

    def reply(self, status, xml):
        # The program reads a JSON string: it takes off the quotes and the escapes of " and /.
        data = json.dumps(xml, ensure_ascii=False).encode("utf-8")
        self.send_response(status)
        self.send_header("Content-Type", "application/json; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def do_GET(self):
        url = urlparse(self.path)
        name = parse_qs(url.query).get("propertyName", [""])[0]
        if url.path != "/GetProperty" or name not in PROPERTY_TYPES:
            self.reply(404, answer_xml("PropertyOfString", [("Error", "unknown property " + name)]))
            return
        self.reply(200, answer_xml("PropertyOf" + PROPERTY_TYPES[name], [("Field", self.printer.property_value(name))]))

    def do_POST(self):
        body = self.rfile.read(int(self.headers.get("Content-Length", 0)))
        if urlparse(self.path).path != "/PostMessage":
            self.reply(404, answer_xml("ReceiptResult", [("Error", "unknown command " + self.path)]))
            return
        try:
            self.reply(200, answer_xml("ReceiptResult", self.printer.post(body)))
        except ET.ParseError as error:
            self.reply(200, answer_xml("ReceiptResult", [("Error", "not a receipt: %s" % error)]))


def main():
    parser = argparse.ArgumentParser(description="Smart printer stand-in on 127.0.0.1")
    parser.add_argument("--port", type=int, default=4444)
    parser.add_argument("--dir", default=os.path.join(os.getcwd(), "smart-printer"), help="records folder")
    parser.add_argument("--serial", default="SP000001", help="serial number of the printer")
    parser.add_argument("--fmid", default="60000001", help="number of its fiscal memory")
    args = parser.parse_args()
    Handler.printer = SmartPrinter(args.dir, args.serial, args.fmid)
    server = ThreadingHTTPServer(("127.0.0.1", args.port), Handler)
    print("smart printer stand-in on http://127.0.0.1:%d, records in %s" % (args.port, args.dir), flush=True)
    server.serve_forever()


if __name__ == "__main__":
    main()
