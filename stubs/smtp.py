#!/usr/bin/env python3
"""Stand-in for the SMTP server that 011 Logging mails its log file to (the setting SMTP_HOST/SMTP_PORT
in web.config points at it). It speaks enough SMTP to take a message and stores each one it receives
as a file in $SMTP_STORE (default .run/mail/), named by arrival time."""
import os, socketserver, time

PORT = int(os.environ.get("SMTP_PORT", "2525"))
STORE = os.environ.get("SMTP_STORE", os.path.join(os.path.dirname(__file__), "..", ".run", "mail"))


class Session(socketserver.StreamRequestHandler):
    def reply(self, line):
        self.wfile.write((line + "\r\n").encode())

    def handle(self):
        self.reply("220 localhost SMTP stand-in")
        sender, rcpts = "", []
        while True:
            line = self.rfile.readline().decode("utf-8", "replace")
            if not line:
                return
            cmd = line.strip().upper()
            if cmd.startswith(("HELO", "EHLO")):
                self.reply("250 localhost")
            elif cmd.startswith("MAIL FROM:"):
                sender, rcpts = line.strip()[10:], []
                self.reply("250 OK")
            elif cmd.startswith("RCPT TO:"):
                rcpts.append(line.strip()[8:])
                self.reply("250 OK")
            elif cmd == "DATA":
                self.reply("354 End data with <CR><LF>.<CR><LF>")
                data = []
                while True:
                    l = self.rfile.readline().decode("utf-8", "replace")
                    if l in (".\r\n", ".\n", ""):
                        break
                    data.append(l[1:] if l.startswith("..") else l)
                os.makedirs(STORE, exist_ok=True)
                name = os.path.join(STORE, "%d.eml" % time.time_ns())
                with open(name, "w") as f:
                    f.write("X-Envelope-From: %s\nX-Envelope-To: %s\n" % (sender, ", ".join(rcpts)) + "".join(data))
                self.reply("250 OK stored")
            elif cmd == "QUIT":
                self.reply("221 Bye")
                return
            elif cmd in ("RSET", "NOOP"):
                self.reply("250 OK")
            else:
                self.reply("502 Command not implemented")


class Server(socketserver.ThreadingTCPServer):
    allow_reuse_address = True
    daemon_threads = True


if __name__ == "__main__":
    Server(("127.0.0.1", PORT), Session).serve_forever()
