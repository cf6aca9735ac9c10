#!/usr/bin/env python3
# Stand-in for the EDOKA SQL Server that the export command (src/tester/Module1.vb) reads.
# A small TDS 7.4 server on 127.0.0.1: PRELOGIN without encryption, LOGIN7 with a SQL login,
# and the RPC of dbo.Get_OnBase_Parameters(@dokumentid), answered from documents.sql (loaded into
# SQLite) as two result sets: the documents and their parameters ('' = every document).
# Anything else (SQL batches, other procedures, integrated security, a wrong login) gets a TDS
# ERROR token.  Usage: python3 server.py [port]   (or SQLSTUB_PORT; default 14330)
# Login: SQLSTUB_USER / SQLSTUB_PASSWORD (default sa / edoka).  Stdlib only.
import os, socketserver, sqlite3, struct, sys

HERE = os.path.dirname(os.path.abspath(__file__))
USER = os.environ.get("SQLSTUB_USER", "sa")
PASSWORD = os.environ.get("SQLSTUB_PASSWORD", "edoka")
COLLATION = bytes([0x09, 0x04, 0xD0, 0x00, 0x34])  # Latin1_General_CI_AS
TABLES = ("dokument", "parameter")


def bvarchar(s):
    return bytes([len(s)]) + s.encode("utf-16-le")


def usvarchar(s):
    return struct.pack("<H", len(s)) + s.encode("utf-16-le")


def token(tok, body):
    return bytes([tok]) + struct.pack("<H", len(body)) + body


def done(tok=0xFD, status=0, curcmd=0, rows=0):
    return bytes([tok]) + struct.pack("<HHQ", status, curcmd, rows)


def error(number, message, cls=16, state=1):
    body = struct.pack("<iBB", number, state, cls) + usvarchar(message) + bvarchar("sqlstub") + bvarchar("") + struct.pack("<i", 1)
    return token(0xAA, body)


def envchange(kind, new, old):
    return token(0xE3, bytes([kind]) + new + old)


class ParseError(Exception):
    pass


def read_param(buf, pos):
    """One RPC parameter: returns (name, value, next position)."""
    n = buf[pos]
    name = buf[pos + 1:pos + 1 + 2 * n].decode("utf-16-le")
    pos += 1 + 2 * n + 1  # name, status flags
    t = buf[pos]
    pos += 1
    if t in (0xE7, 0xEF, 0xA7, 0xAF):  # nvarchar, nchar, varchar, char
        maxlen = struct.unpack_from("<H", buf, pos)[0]
        pos += 2 + 5
        wide = t in (0xE7, 0xEF)
        if maxlen == 0xFFFF:  # (max): PLP chunks
            total = struct.unpack_from("<Q", buf, pos)[0]
            pos += 8
            if total == 0xFFFFFFFFFFFFFFFF:
                return name, None, pos
            data = b""
            while True:
                ln = struct.unpack_from("<I", buf, pos)[0]
                pos += 4
                if ln == 0:
                    break
                data += buf[pos:pos + ln]
                pos += ln
        else:
            ln = struct.unpack_from("<H", buf, pos)[0]
            pos += 2
            if ln == 0xFFFF:
                return name, None, pos
            data = buf[pos:pos + ln]
            pos += ln
        return name, data.decode("utf-16-le" if wide else "cp1252"), pos
    if t == 0x26:  # intn
        pos += 1
        ln = buf[pos]
        pos += 1
        return name, (int.from_bytes(buf[pos:pos + ln], "little", signed=True) if ln else None), pos + ln
    raise ParseError("Parameter '%s' has a type (0x%02X) the stand-in does not take." % (name, t))


def result_set(db, table, dokumentid):
    cols = db.execute("PRAGMA table_info(%s)" % table).fetchall()
    rows = db.execute("SELECT * FROM %s WHERE ? = '' OR dokumentid = ? ORDER BY rowid" % table,
                      (dokumentid, dokumentid)).fetchall()
    meta = struct.pack("<H", len(cols))
    ints = []
    for c in cols:
        is_int = c[2].upper() == "INTEGER"
        ints.append(is_int)
        meta += struct.pack("<IH", 0, 0x0009)  # user type; nullable, updateable unknown
        meta += (b"\x26\x04" if is_int else b"\xE7" + struct.pack("<H", 8000) + COLLATION)
        meta += bvarchar(c[1])
    out = bytes([0x81]) + meta
    for r in rows:
        out += b"\xD1"
        for v, is_int in zip(r, ints):
            if v is None:
                out += b"\x00" if is_int else b"\xFF\xFF"
            elif is_int:
                out += b"\x04" + struct.pack("<i", v)
            else:
                data = str(v).encode("utf-16-le")
                out += struct.pack("<H", len(data)) + data
    return out + done(0xFF, 0x11, 0xC1, len(rows))  # more, count, SELECT


class Handler(socketserver.BaseRequestHandler):
    def recv_message(self):
        """Returns (packet type, whole message) or (None, None) at end of stream."""
        data, kind = b"", None
        while True:
            head = self.recv_exact(8)
            if head is None:
                return None, None
            kind, status, length = head[0], head[1], struct.unpack(">H", head[2:4])[0]
            data += self.recv_exact(length - 8) or b""
            if status & 0x01:
                return kind, data

    def recv_exact(self, n):
        buf = b""
        while len(buf) < n:
            part = self.request.recv(n - len(buf))
            if not part:
                return None
            buf += part
        return buf

    def send(self, payload, kind=0x04):
        size = self.packet_size - 8
        chunks = [payload[i:i + size] for i in range(0, len(payload), size)] or [b""]
        for i, chunk in enumerate(chunks):
            last = i == len(chunks) - 1
            self.request.sendall(struct.pack(">BBHHBB", kind, 1 if last else 0, len(chunk) + 8, 51, (i + 1) % 256, 0) + chunk)

    def handle(self):
        self.packet_size = 4096
        kind, msg = self.recv_message()
        if kind != 0x12:
            return
        opts = [(0, bytes([15, 0, 0x07, 0xD0, 0, 0])), (1, b"\x02"), (2, b"\x00"), (4, b"\x00")]  # encryption not supported
        head_len = 5 * len(opts) + 1
        head, body = b"", b""
        for o, v in opts:
            head += struct.pack(">BHH", o, head_len + len(body), len(v))
            body += v
        self.send(head + b"\xFF" + body)
        kind, msg = self.recv_message()
        if kind != 0x10 or not self.login(msg):
            return
        self.db = sqlite3.connect(":memory:")
        with open(os.path.join(HERE, "documents.sql"), encoding="utf-8") as f:
            self.db.executescript(f.read())
        while True:
            kind, msg = self.recv_message()
            if kind is None:
                return
            if kind == 0x03:
                self.send(self.rpc(msg))
            elif kind == 0x06:  # attention
                self.send(done(status=0x20))
            else:
                self.send(error(40000, "The stand-in answers only the RPC of dbo.Get_OnBase_Parameters, not packet type 0x%02X." % kind) + done(status=0x02))

    def login(self, msg):
        packet_size = struct.unpack_from("<I", msg, 8)[0]
        flags2 = msg[25]

        def field(i):
            off, ln = struct.unpack_from("<HH", msg, 36 + 4 * i)
            return msg[off:off + 2 * ln]
        user = field(1).decode("utf-16-le")
        password = bytes((((b ^ 0xA5) << 4) & 0xF0) | ((b ^ 0xA5) >> 4) for b in field(2)).decode("utf-16-le")
        database = field(8).decode("utf-16-le") or "master"
        if flags2 & 0x80:
            self.send(error(18452, "Login failed. The stand-in takes only SQL logins, not integrated security.", 14) + done(status=0x02))
            return False
        if (user, password) != (USER, PASSWORD):
            self.send(error(18456, "Login failed for user '%s'." % user, 14) + done(status=0x02))
            return False
        if 512 <= packet_size <= 32767:
            self.packet_size = packet_size
        ack = struct.pack("<B", 1) + bytes([0x74, 0, 0, 4]) + bvarchar("sqlstub") + bytes([15, 0, 0x07, 0xD0])
        self.send(envchange(1, bvarchar(database), bvarchar("master"))
                  + envchange(7, bytes([5]) + COLLATION, b"\x00")
                  + envchange(4, bvarchar(str(self.packet_size)), bvarchar("4096"))
                  + token(0xAD, ack) + done())
        return True

    def rpc(self, msg):
        pos = struct.unpack_from("<I", msg, 0)[0]  # skip ALL_HEADERS
        ln = struct.unpack_from("<H", msg, pos)[0]
        if ln == 0xFFFF:
            return error(2812, "The stand-in knows no procedure by id %d." % struct.unpack_from("<H", msg, pos + 2)[0]) + done(0xFE, 0x02)
        proc = msg[pos + 2:pos + 2 + 2 * ln].decode("utf-16-le")
        pos += 2 + 2 * ln + 2
        parts = [p.strip("[]").lower() for p in proc.split(".")]
        if parts[-1] != "get_onbase_parameters" or (len(parts) > 1 and parts[-2] not in ("dbo", "")):
            return error(2812, "Could not find stored procedure '%s'." % proc) + done(0xFE, 0x02)
        params = {}
        try:
            while pos < len(msg) and msg[pos] not in (0x80, 0xFF):
                name, value, pos = read_param(msg, pos)
                params[name.lstrip("@").lower()] = value
        except (ParseError, struct.error, IndexError) as e:
            return error(8016, str(e) if isinstance(e, ParseError) else "The RPC request is malformed.") + done(0xFE, 0x02)
        if "dokumentid" not in params:
            return error(201, "Procedure or function '%s' expects parameter '@dokumentid', which was not supplied." % proc) + done(0xFE, 0x02)
        dokumentid = "" if params["dokumentid"] is None else str(params["dokumentid"])
        out = b"".join(result_set(self.db, t, dokumentid) for t in TABLES)
        return out + b"\x79" + struct.pack("<i", 0) + done(0xFE, 0, 0xE0)


class Server(socketserver.ThreadingTCPServer):
    daemon_threads = True
    allow_reuse_address = True


if __name__ == "__main__":
    port = int(sys.argv[1] if len(sys.argv) > 1 else os.environ.get("SQLSTUB_PORT", "14330"))
    with Server(("127.0.0.1", port), Handler) as srv:
        print("SQL Server stand-in listening on 127.0.0.1:%d" % port, flush=True)
        srv.serve_forever()
