#!/usr/bin/env python3
"""Stand-in for the logbook services that the program uploads to (eQSL, Club Log, HRDLOG.net and
the QRZ.com logbook) and for the two member-list downloads (eQSL, LoTW), on 127.0.0.1 ports 80
and 443, routed by path. It parses the ADIF that it gets, requires CALL, QSO_DATE, TIME_ON, BAND
and MODE, keeps each service's accepted records in a store file and refuses a duplicate (same
call, date, time and band at that service).

Usage (as root, by setup.sh): services.py STORE_DIR CERT KEY
"""
import email.parser
import email.policy
import http.server
import os
import re
import ssl
import sys
import threading
import urllib.parse

STUBS = os.path.dirname(os.path.abspath(__file__))
REQUIRED = ("CALL", "QSO_DATE", "TIME_ON", "BAND", "MODE")
FIELD = re.compile(r"<([A-Za-z0-9_]+)(?::(\d+)(?::[A-Za-z])?)?>")
DOWNLOADS = {"/DownloadedFiles/eQSLMemberList.csv": "eQSLMemberList.csv",
             "/lotw-user-activity.csv": "lotw-user-activity.csv"}
store_dir = "."
lock = threading.Lock()


def parse_adif(text):
    """Returns the header's fields (those before <EOH>) and the records (each ended by <EOR>),
    as dicts of upper-case field names to values."""
    header, records, current, pos = {}, [], {}, 0
    while True:
        m = FIELD.search(text, pos)
        if not m:
            return header, records
        name, pos = m.group(1).upper(), m.end()
        if name == "EOH":
            header, current = current, {}
        elif name == "EOR":
            records.append(current)
            current = {}
        else:
            length = int(m.group(2) or 0)
            current[name] = text[pos:pos + length]
            pos += length


def to_adif(record):
    return "".join("<%s:%d>%s " % (k, len(v), v) for k, v in record.items()) + "<EOR>"


def dupe_key(record):
    return (record["CALL"].upper(), record["QSO_DATE"], record["TIME_ON"], record["BAND"].lower())


def missing(record):
    """The first required field that the record lacks, or None."""
    return next((name for name in REQUIRED if not record.get(name)), None)


def accept(service, record):
    """Stores the record at the service: 'ok', 'dupe', or the name of a missing field."""
    absent = missing(record)
    if absent:
        return absent
    path = os.path.join(store_dir, service + ".adi")
    with lock:
        stored = []
        if os.path.exists(path):
            with open(path, encoding="utf-8") as f:
                stored = parse_adif(f.read())[1]
        if any(dupe_key(r) == dupe_key(record) for r in stored):
            return "dupe"
        with open(path, "a", encoding="utf-8") as f:
            f.write(to_adif(record) + "\n")
        return "ok"


def first_record(adif):
    records = parse_adif(adif)[1]
    return records[0] if records else {}


def parse_form(body):
    """A URL-encoded form body, decoded as the services decode it."""
    return dict(urllib.parse.parse_qsl(body.strip(), keep_blank_values=True))


def clublog(form):
    if not (form.get("email") and form.get("password") and form.get("callsign")):
        return 403, "Invalid login"
    result = accept("clublog", first_record(form.get("adif", "")))
    if result == "ok":
        return 200, "OK"
    if result == "dupe":
        return 200, "Dupe"
    return 400, "Rejected: missing " + result


def hrdlog(form):
    if not (form.get("Callsign") and form.get("Code")):
        error = "Callsign or upload code missing"
    else:
        result = accept("hrdlog", first_record(form.get("ADIFData", "")))
        if result == "ok":
            return 200, "<response><result>ok</result></response>"
        error = "Duplicate QSO" if result == "dupe" else "Missing field " + result
    return 200, "<response><insert>0</insert><error>%s</error></response>" % error


def qrz(form):
    if not form.get("KEY"):
        reason = "invalid api key"
    elif form.get("ACTION") != "INSERT":
        reason = "unknown action"
    else:
        reason = accept("qrz", first_record(form.get("ADIF", "")))
        if reason == "ok":
            with lock:
                with open(os.path.join(store_dir, "qrz.adi"), encoding="utf-8") as f:
                    logid = sum(1 for _ in f)
            return 200, "RESULT=OK&LOGID=%d&COUNT=1" % logid
        reason = "duplicate" if reason == "dupe" else "missing field " + reason
    return 200, "RESULT=FAIL&REASON=%s&STATUS=FAIL" % reason


def eqsl(content_type, body):
    """A multipart upload of one ADIF file: a header of EQSL_USER, EQSL_PSWD and
    APP_EQSL_QTH_NICKNAME ending in <eoh>, then the records."""
    message = email.parser.BytesParser(policy=email.policy.HTTP).parsebytes(
        b"Content-Type: " + content_type.encode() + b"\r\n\r\n" + body)
    files = [p for p in message.iter_parts() if p.get_filename()] if message.is_multipart() else []
    if not files:
        return 200, "Error: no file uploaded"
    header, records = parse_adif(files[0].get_payload(decode=True).decode("utf-8", "replace"))
    if not (header.get("EQSL_USER") and header.get("EQSL_PSWD")):
        return 200, "Error: EQSL_USER or EQSL_PSWD is empty"
    added = sum(1 for r in records if accept("eqsl", r) == "ok")
    return 200, "Result: %d out of %d records added" % (added, len(records))


class Handler(http.server.BaseHTTPRequestHandler):
    protocol_version = "HTTP/1.1"

    def reply(self, status, body, content_type="text/plain; charset=utf-8"):
        data = body if isinstance(body, bytes) else body.encode("utf-8")
        self.send_response(status)
        self.send_header("Content-Type", content_type)
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def do_GET(self):
        name = DOWNLOADS.get(urllib.parse.urlsplit(self.path).path)
        if not name:
            return self.reply(404, "Not found")
        with open(os.path.join(STUBS, name), "rb") as f:
            self.reply(200, f.read(), "text/csv")

    def do_POST(self):
        body = self.rfile.read(int(self.headers.get("Content-Length", 0)))
        path = urllib.parse.urlsplit(self.path).path
        if path == "/qslcard/importADIF.cfm":
            return self.reply(*eqsl(self.headers.get("Content-Type", ""), body))
        routes = {"/realtime.php": clublog, "/NewEntry.aspx": hrdlog, "/api": qrz}
        if path not in routes:
            return self.reply(404, "Not found")
        self.reply(*routes[path](parse_form(body.decode("utf-8", "replace"))))


def main():
    global store_dir
    store_dir, cert, key = sys.argv[1:4]
    plain = http.server.ThreadingHTTPServer(("127.0.0.1", 80), Handler)
    secure = http.server.ThreadingHTTPServer(("127.0.0.1", 443), Handler)
    context = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
    context.load_cert_chain(cert, key)
    secure.socket = context.wrap_socket(secure.socket, server_side=True)
    threading.Thread(target=plain.serve_forever, daemon=True).start()
    secure.serve_forever()


if __name__ == "__main__":
    main()
