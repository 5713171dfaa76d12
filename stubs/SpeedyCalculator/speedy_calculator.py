#!/usr/bin/env python3
"""Stand-in for the Speedy courier's price calculator, which the WebForms store (009_DomainModel,
DeliveryCalculator.aspx) reaches over HTTP at the settings settlements, services and outsidecalc:

  GET  /speedy/settlements.txt   the settlements, one "ID=>name" a line, in code page 1251
  GET  /speedy/services.txt      the services, the same way
  POST /speedy/calc              takes the calculator's form (SNDR, RCPT, SERVICE, WEIGHT, DOC, FRAG,
                                 INS, PAL, VAL, ... in code page 1251) and answers
                                 <Result><ErrorMsg>OK</ErrorMsg><SpeedyPrice>5.40</SpeedyPrice></Result>

Settlements, services and rates come from speedy-data.json beside this file. The price is the
service's base rate plus its rate a kilogram times WEIGHT, plus the insurance share of INS and the
fragile surcharge when FRAG is Y. An unknown settlement or service, or a bad weight, is answered
with its message in ErrorMsg and a price of 0.00.

Start:  python3 stubs/SpeedyCalculator/speedy_calculator.py --port 8092   (009_DomainModel/run.sh does)
"""
import argparse
import json
import os
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qs

DATA = json.load(open(os.path.join(os.path.dirname(os.path.abspath(__file__)), "speedy-data.json"), encoding="utf-8"))


def price(form):
    value = lambda name: form.get(name, [""])[0]
    if value("RCPT") not in DATA["settlements"]:
        return "Unknown settlement.", 0.0
    if value("SERVICE") not in DATA["prices"]:
        return "Unknown service.", 0.0
    try:
        weight = float(value("WEIGHT").replace(",", "."))
        insured = float((value("INS") or "0").replace(",", "."))
    except ValueError:
        return "Wrong weight or value.", 0.0
    base, per_kg = DATA["prices"][value("SERVICE")]
    total = base + per_kg * weight + DATA["insurance"] * insured
    if value("FRAG") == "Y":
        total += DATA["fragile"]
    return "OK", total


class Handler(BaseHTTPRequestHandler):
    def answer(self, text, kind):
        body = text.encode("cp1251")
        self.send_response(200)
        self.send_header("Content-Type", kind + "; charset=windows-1251")
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)

    def do_GET(self):
        name = self.path.split("?")[0]
        lists = {"/speedy/settlements.txt": "settlements", "/speedy/services.txt": "services"}
        if name not in lists:
            self.send_error(404)
            return
        self.answer("".join("%s=>%s\r\n" % pair for pair in DATA[lists[name]].items()), "text/plain")

    def do_POST(self):
        if self.path.split("?")[0] != "/speedy/calc":
            self.send_error(404)
            return
        body = self.rfile.read(int(self.headers.get("Content-Length", 0))).decode("ascii", "replace")
        message, total = price(parse_qs(body, encoding="cp1251"))
        self.answer("<Result><ErrorMsg>%s</ErrorMsg><SpeedyPrice>%.2f</SpeedyPrice></Result>" % (message, total), "text/xml")


if __name__ == "__main__":
    parser = argparse.ArgumentParser(description=__doc__.splitlines()[0])
    parser.add_argument("--port", type=int, default=8092)
    ThreadingHTTPServer(("127.0.0.1", parser.parse_args().port), Handler).serve_forever()
