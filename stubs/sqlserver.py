#!/usr/bin/env python3
"""A small stand-in for Microsoft SQL Server, for running 001's page on this machine.

It listens on 127.0.0.1 and speaks as much of TDS 7.4 as SqlConnection.Open and
SqlDataAdapter.Fill of a plain SELECT need: pre-login without encryption, login (any SQL
login is accepted) and SQL batches. Each batch's text goes to an in-memory SQLite database
loaded at start from a SQL script; the rows come back as NVARCHAR columns, and SQLite's
errors as TDS errors, so that the caller gets a SqlException.

Usage: sqlserver.py PORT SCRIPT.sql
"""
import socketserver
import sqlite3
import struct
import sys
import threading

PACKET_SIZE = 4096
COLLATION = bytes([0x09, 0x04, 0xD0, 0x00, 0x34])  # SQL_Latin1_General_CP1_CI_AS


def b_varchar(text):
    return bytes([len(text)]) + text.encode("utf-16-le")


def us_varchar(text):
    return struct.pack("<H", len(text)) + text.encode("utf-16-le")


def done(status, command=0, rows=0):
    return b"\xFD" + struct.pack("<HHQ", status, command, rows)


def prelogin_reply():
    # Options VERSION and ENCRYPTION, then the terminator; ENCRYPTION 0x02 = not supported.
    version = bytes([16, 0, 0, 0, 0, 0])
    offset = 5 + 5 + 1
    table = struct.pack(">BHH", 0x00, offset, len(version))
    table += struct.pack(">BHH", 0x01, offset + len(version), 1) + b"\xFF"
    return table + version + b"\x02"


def login_reply():
    body = b"\x01" + bytes([0x74, 0x00, 0x00, 0x04]) + b_varchar("sqlserver.py") + bytes([16, 0, 0, 0])
    return b"\xAD" + struct.pack("<H", len(body)) + body + done(0)


def result_reply(names, rows):
    out = b"\x81" + struct.pack("<H", len(names))
    for name in names:
        out += struct.pack("<IHBH", 0, 0x0009, 0xE7, 8000) + COLLATION + b_varchar(name)
    for row in rows:
        out += b"\xD1"
        for value in row:
            if value is None:
                out += b"\xFF\xFF"
            else:
                data = str(value).encode("utf-16-le")
                out += struct.pack("<H", len(data)) + data
    return out + done(0x10, 0xC1, len(rows))


def error_reply(message):
    body = struct.pack("<iBB", 50000, 1, 16) + us_varchar(message)
    body += b_varchar("sqlserver.py") + b_varchar("") + struct.pack("<i", 1)
    return b"\xAA" + struct.pack("<H", len(body)) + body + done(0x02)


class Handler(socketserver.BaseRequestHandler):
    def read_exact(self, count):
        data = b""
        while len(data) < count:
            chunk = self.request.recv(count - len(data))
            if not chunk:
                raise EOFError
            data += chunk
        return data

    def read_message(self):
        """Returns the type and payload of the next message, joined from its packets."""
        payload = b""
        while True:
            kind, status, length = struct.unpack(">BBH", self.read_exact(8)[:4])
            payload += self.read_exact(length - 8)
            if status & 0x01:
                return kind, payload

    def send(self, payload):
        room = PACKET_SIZE - 8
        chunks = [payload[i:i + room] for i in range(0, len(payload), room)] or [b""]
        for number, chunk in enumerate(chunks, 1):
            status = 0x01 if number == len(chunks) else 0x00
            header = struct.pack(">BBHHBB", 0x04, status, len(chunk) + 8, 0, number % 256, 0)
            self.request.sendall(header + chunk)

    def handle(self):
        try:
            while True:
                kind, payload = self.read_message()
                if kind == 0x12:
                    self.send(prelogin_reply())
                elif kind == 0x10:
                    self.send(login_reply())
                elif kind == 0x01:
                    headers = struct.unpack("<I", payload[:4])[0]
                    self.send(self.server.run(payload[headers:].decode("utf-16-le")))
                else:
                    self.send(error_reply("Unsupported TDS message type 0x%02X" % kind))
        except (EOFError, ConnectionError):
            pass


class Server(socketserver.ThreadingTCPServer):
    daemon_threads = True
    allow_reuse_address = True

    def __init__(self, port, script):
        super().__init__(("127.0.0.1", port), Handler)
        self.database = sqlite3.connect(":memory:", check_same_thread=False)
        with open(script, encoding="utf-8") as f:
            self.database.executescript(f.read())
        self.lock = threading.Lock()

    def run(self, sql):
        with self.lock:
            try:
                cursor = self.database.execute(sql)
                rows = cursor.fetchall()
            except sqlite3.Error as e:
                return error_reply(str(e))
        if cursor.description is None:
            return done(0x10, 0, max(cursor.rowcount, 0))
        return result_reply([d[0] for d in cursor.description], rows)


if __name__ == "__main__":
    Server(int(sys.argv[1]), sys.argv[2]).serve_forever()
