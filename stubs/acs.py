#!/usr/bin/env python3
"""Stand-in for a scheme's ACS (auto-configuration) server, which HelpersAutoprov.ACS.RequestParams
asks for a user's parameters. A scheme's ACSServer points at http://127.0.0.1:$ACS_PORT/ (default 8091).

POST / with scheme, licid, lcid, username, password, event (form data): answers the user's parameters
as "name=value" lines, or FaultCode/FaultString when the user is unknown or the password is wrong.
PUT /users/<username> with password and name=value lines as form data: stores that user (what a test
sets up); users live in memory only."""
import os
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qsl

PORT = int(os.environ.get("ACS_PORT", "8091"))
USERS = {}


class Handler(BaseHTTPRequestHandler):
    def form(self):
        body = self.rfile.read(int(self.headers.get("Content-Length") or 0)).decode("utf-8")
        return dict(parse_qsl(body, keep_blank_values=True))

    def answer(self, code, text):
        data = text.encode("utf-8")
        self.send_response(code)
        self.send_header("Content-Type", "text/plain; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def do_PUT(self):
        if not self.path.startswith("/users/"):
            return self.answer(404, "FaultCode=404\nFaultString=Not found")
        USERS[self.path[len("/users/"):]] = self.form()
        self.answer(200, "OK")

    def do_POST(self):
        f = self.form()
        user = USERS.get(f.get("username", ""))
        if user is None or user.get("password") != f.get("password"):
            return self.answer(200, "FaultCode=8002\nFaultString=Unknown user or wrong password")
        self.answer(200, "".join("%s=%s\n" % (k, v) for k, v in user.items() if k != "password"))

    def log_message(self, *args):
        pass


if __name__ == "__main__":
    ThreadingHTTPServer(("127.0.0.1", PORT), Handler).serve_forever()
