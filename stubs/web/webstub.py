#!/usr/bin/env python3
"""Stand-in for the web servers the programs call: the quote feeds (Yahoo CSV for the marquee and for
StockTickerApp, MSN XML for StockTickerApp), the marquee's sponsor feed, and StockTickerApp's update
file, update download and bug-report address. It listens on 127.0.0.1 as a plain HTTP proxy (the
programs reach it through http_proxy), answers only those requests, from quotes.csv and updates.csv
beside it, refuses every other one with 502 and never forwards anything.
Prices move by a small random step on every answer; change and percent change follow from the price
in quotes.csv. The update download is bin/<download> (built by build.sh), sent slowly. A bug report's query is
appended to $BUG_REPORT_LOG (default: bug-reports.txt beside this file).
Usage: webstub.py [port] (default 8089)."""
import csv, os, random, sys, threading, time
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qs, urlsplit
from xml.sax.saxutils import escape, quoteattr

HERE = os.path.dirname(os.path.abspath(__file__))
with open(os.path.join(HERE, "quotes.csv"), newline="") as f:
    SYMBOLS = {row["symbol"]: row for row in csv.DictReader(f)}
PRICES = {symbol: float(row["price"]) for symbol, row in SYMBOLS.items()}
with open(os.path.join(HERE, "updates.csv"), newline="") as f:
    UPDATES = list(csv.DictReader(f))
VENDOR = "www.ticker-vendor.example"
LOCK = threading.Lock()
# MSN's exchange prefixes and the Yahoo suffixes the data file uses for the same exchanges.
MSN_PREFIXES = {"CA:": (".TO", ".V"), "FRA:": (".F",), "LON:": (".L",), "AX:": (".AX",), "MCE:": (".MA",)}


def quote(symbol):
    """The next price of a known symbol with its change and percent change, or None."""
    row = SYMBOLS.get(symbol)
    if row is None:
        return None
    with LOCK:
        PRICES[symbol] = round(max(0.01, PRICES[symbol] * (1 + random.uniform(-0.01, 0.01))), 2)
        price = PRICES[symbol]
    change = round(price - float(row["price"]), 2)
    return row, price, change, round(change / float(row["price"]) * 100, 2)


def yahoo_fields(symbol, fields):
    """One Yahoo CSV line with the fields the f parameter names, in its order."""
    q = quote(symbol)
    values = {"s": '"%s"' % symbol}
    if q:
        row, price, change, percent = q
        values.update(l1="%.2f" % price, c1="%+.2f" % change, n='"%s"' % row["name"],
                      v=row["volume"], p2='"%+.2f%%"' % percent)
    else:
        values.update(l1="0.00", c1="N/A", n='"%s"' % symbol, v="N/A", p2='"N/A"')
    out, i = [], 0
    while i < len(fields):
        code = fields[i:i + 2] if fields[i:i + 2] in values else fields[i]
        out.append(values.get(code, "N/A"))
        i += len(code)
    return ",".join(out)


def msn_symbol(requested):
    """The data file's symbol for an MSN symbol such as CA:RY."""
    for prefix, suffixes in MSN_PREFIXES.items():
        if requested.startswith(prefix):
            return next((requested[len(prefix):] + s for s in suffixes if requested[len(prefix):] + s in SYMBOLS),
                        requested[len(prefix):] + suffixes[0])
    return requested


def msn_reply(symbols):
    lines = ['<?xml version="1.0" encoding="utf-8" ?>', "<Root>"]
    for requested in symbols:
        q = quote(msn_symbol(requested))
        if q is None:
            lines.append("<!-- Exchange missing - symbol: %s data: Unexpected Symbol: %s -->" % (requested, requested))
            continue
        row, price, change, percent = q
        lines.append('<Symbol Symbol=%s Price="%.2f" Change="%s" Name=%s TodayVolume="%s" Pullback="%+.2f%%"><Related></Related></Symbol>'
                     % (quoteattr(requested), price, "0" if change == 0 else "%+.2f" % change, quoteattr(row["name"]),
                        "{:,}".format(int(row["volume"])), percent))
    lines.append("</Root>")
    return "\n".join(lines)


class Handler(BaseHTTPRequestHandler):
    def reply(self, body, content_type="text/plain"):
        data = body if isinstance(body, bytes) else body.encode("utf-8")
        self.send_response(200)
        self.send_header("Content-Type", content_type)
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def do_GET(self):
        url = urlsplit(self.path)
        query = parse_qs(url.query)
        where = url.netloc + url.path
        if where == "finance.yahoo.com/d/quotes.csv" and "s" in query:
            self.reply("".join(yahoo_fields(s, query.get("f", ["sl1c1n"])[0]) + "\r\n" for s in query["s"]))
        elif where == "download.finance.yahoo.com/d/quotes.csv" and "s" in query:
            lines = []
            for s in (s for s in query["s"][0].split(",") if s):
                q = quote(s)
                if q:
                    row, price, change, percent = q
                    lines.append('"%s","%s",%.2f,%s,%+.2f,"%+.2f%%"' % (row["name"], s, price, row["volume"], change, percent))
                else:
                    lines.append('"%s","%s",0.00,N/A,N/A,"N/A"' % (s, s))
            self.reply("".join(line + "\n" for line in lines))
        elif where == "data.msn.com/external/standalone/tickerDataforMyQs.aspx" and "symbols" in query:
            self.reply(msn_reply([s for s in query["symbols"][0].split(",") if s]), "text/xml")
        elif where == "feed.example/sstockxml.xml":
            self.reply('<?xml version="1.0" encoding="utf-8"?>\n<SponsorStocks>\n%s</SponsorStocks>\n' % "".join(
                "  <Symbol>%s</Symbol>\n" % escape(s) for s, row in SYMBOLS.items() if row["sponsored"] == "yes"), "text/xml")
        elif where == VENDOR + "/updates.xml":
            self.reply("<UpdateFiles>\n%s</UpdateFiles>\n" % "".join(
                '  <UpdateFile ProductName=%s>\n    <ChangesURL>%s</ChangesURL>\n    <ProductVersion>%s</ProductVersion>\n'
                '    <DownloadURL>http://%s/downloads/%s</DownloadURL>\n  </UpdateFile>\n'
                % (quoteattr(u["product"]), escape(u["changes"]), escape(u["version"]), VENDOR, escape(u["download"]))
                for u in UPDATES), "text/xml")
        elif url.netloc == VENDOR and url.path.startswith("/downloads/") and \
                url.path[len("/downloads/"):] in [u["download"] for u in UPDATES]:
            with open(os.path.join(HERE, "bin", url.path[len("/downloads/"):]), "rb") as f:
                data = f.read()
            # Sent in 20 parts over about 3 seconds, as a download that takes a while.
            self.send_response(200)
            self.send_header("Content-Type", "application/octet-stream")
            self.send_header("Content-Length", str(len(data)))
            self.end_headers()
            part = len(data) // 20 + 1
            for start in range(0, len(data), part):
                self.wfile.write(data[start:start + part])
                self.wfile.flush()
                time.sleep(0.15)
        else:
            self.send_error(502, "Not served by the web stand-in")

    def do_POST(self):
        url = urlsplit(self.path)
        self.rfile.read(int(self.headers.get("Content-Length") or 0))
        if url.netloc == VENDOR and url.path.rstrip("/") == "/bugreport":
            with open(os.environ.get("BUG_REPORT_LOG", os.path.join(HERE, "bug-reports.txt")), "a") as f:
                f.write(" ".join("%s=%s" % (k, v[0]) for k, v in parse_qs(url.query).items()) + "\n")
            self.reply("Thank you! Your bug report has been received.")
        else:
            self.send_error(502, "Not served by the web stand-in")


if __name__ == "__main__":
    ThreadingHTTPServer(("127.0.0.1", int(sys.argv[1]) if len(sys.argv) > 1 else 8089), Handler).serve_forever()
