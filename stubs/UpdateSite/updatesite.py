# Stand-in for the suite's update site (the web server 006 FLMaint asks for updates), on 127.0.0.1.
# Programs reach it as an HTTP proxy (http_proxy=http://127.0.0.1:PORT), whatever host name they ask for:
#   GET /Productupdate.htm           start page holding <UPDPAGE=...>, the address of the update page
#   GET /maint/update.htm?SN=..      the Priority Support membership check: a member gets <VLIST=...> (its
#                                    file list), anyone else <ERROR=-1|...> with <INFO=...> and <GOTO=...>
#   GET /maint/list                  the member's file list
#   GET /<dir>/<name>.zip            an update zip from the member's folder
# Nobody is a member until the caller's own control call says so (sent straight to 127.0.0.1:PORT):
#   POST /_control/member    form fields list=<file list text>, root=<folder whose zips are served>
#   POST /_control/down      the site is down for service: every other request answers 503
#   POST /_control/reset     back to "not a member" (and up)
#   GET  /_control/log       the requests received so far, one "METHOD URL" a line
# Usage: python3 updatesite.py [--port N] [--stdin]; prints "PORT <n>" once listening; with --stdin it ends
# when its standard input closes (the tests start it so, and it goes with them).
import os
import sys
import threading
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import urlsplit, parse_qs

STATE = {"member": False, "list": "", "root": "", "down": False, "log": []}
LOCK = threading.Lock()
NOT_MEMBER = "Your serial number is not currently a member of Priority Support."
INFO = "Priority Support membership gives you every update as soon as it is released."
GOTO = "http://www.bellanex.example/prioritysupport.htm"


class Handler(BaseHTTPRequestHandler):
    def log_message(self, *args):
        pass

    def send(self, code, body, ctype="text/html"):
        data = body if isinstance(body, bytes) else body.encode("utf-8")
        self.send_response(code)
        self.send_header("Content-Type", ctype)
        self.send_header("Content-Length", str(len(data)))
        self.send_header("Connection", "close")
        self.end_headers()
        if self.command != "HEAD":
            self.wfile.write(data)

    def do_POST(self):
        path = urlsplit(self.path).path
        length = int(self.headers.get("Content-Length") or 0)
        form = parse_qs(self.rfile.read(length).decode("utf-8"), keep_blank_values=True)
        with LOCK:
            if path == "/_control/member":
                STATE.update(member=True, list=form.get("list", [""])[0], root=form.get("root", [""])[0])
                return self.send(200, "member")
            if path == "/_control/down":
                STATE.update(down=True)
                return self.send(200, "down")
            if path == "/_control/reset":
                STATE.update(member=False, list="", root="", down=False, log=[])
                return self.send(200, "reset")
        self.send(404, "not found")

    def do_GET(self):
        url = urlsplit(self.path)
        host = url.netloc or self.headers.get("Host", "")
        path = url.path
        with LOCK:
            if path == "/_control/log":
                return self.send(200, "\n".join(STATE["log"]), "text/plain")
            STATE["log"].append("GET " + self.path)
            member, root, listing, down = STATE["member"], STATE["root"], STATE["list"], STATE["down"]
        if down:
            return self.send(503, "<html><head><title>Error 503 Service Unavailable</title></head></html>")
        if path.lower() == "/productupdate.htm":
            return self.send(200, "<html><body>Product updates <UPDPAGE=http://%s/maint/update.htm></body></html>" % host)
        if path.lower() == "/maint/update.htm":
            if member and "SN" in parse_qs(url.query):
                return self.send(200, "<html><body><VLIST=http://%s/maint/list></body></html>" % host)
            return self.send(200, "<html><body><ERROR=-1|%s><INFO=%s><GOTO=%s></body></html>" % (NOT_MEMBER, INFO, GOTO))
        if path.lower() == "/maint/list":
            return self.send(200, listing, "text/plain") if member else self.send(403, "Forbidden")
        if path.lower().endswith(".zip"):
            if not member:
                return self.send(403, "Forbidden")
            file = os.path.join(root, *[p for p in path.split("/") if p and p != ".."])
            if os.path.isfile(file):
                with open(file, "rb") as f:
                    return self.send(200, f.read(), "application/zip")
        self.send(404, "<html><head><title>Error 404 Not Found</title></head></html>")


def main():
    port = int(sys.argv[sys.argv.index("--port") + 1]) if "--port" in sys.argv else 0
    server = ThreadingHTTPServer(("127.0.0.1", port), Handler)
    server.daemon_threads = True
    print("PORT %d" % server.server_address[1], flush=True)

    def watch_stdin():
        try:
            while sys.stdin.read(1):
                pass
        except Exception:
            pass
        os._exit(0)

    if "--stdin" in sys.argv:
        threading.Thread(target=watch_stdin, daemon=True).start()
    server.serve_forever()


if __name__ == "__main__":
    main()
