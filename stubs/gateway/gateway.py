#!/usr/bin/env python3
"""Stand-in for the CAN gateway (a device) of SyraVik (004) and SyraVik Workshop (002).

It is not the gateway: it connects as a TCP client to the program's server, sends the status
answer the program waits for (tx mailboxes free, on CAN ports 0-3), sends the frames of a text
file, and prints every frame it receives, decoded. It answers nothing by itself.

Frames are 16 bytes: 0 CRC-8 (poly 0x31, init 0, MSB first, no final XOR) over bytes 1-15,
1 flags/status, 2 port (CAN number - 1, 0-3), 3 DLC in the high nibble (0-8 data, 9 remote,
10 status answer, others commands), 4-7 id little-endian (bit 30 = extended), 8-15 data.
The program's FF FF after each read is skipped.

Usage: gateway.py [--tx-free N] [--no-status] [--stay SEC] host port [frames.txt]

Frames file, one line each ('#' starts a comment), fields in this order, each optional:
  <ID       first wait for a frame with this id (hex) from the program
  +MS       then wait MS milliseconds (decimal)
  PORT ID DATA...   send a frame: port 0-3, id hex (extended when > 7FF or written with a
            trailing x), data hex bytes ("01 02" or "0102", up to 8); DATA "r" = remote frame
  status N  instead of a frame: send status answers with N tx mailboxes free
"""
import argparse
import socket
import sys
import threading
import time

EXT = 0x40000000


def crc8(data, crc=0):
    for b in data:
        crc ^= b
        for _ in range(8):
            crc = ((crc << 1) ^ 0x31) & 0xFF if crc & 0x80 else (crc << 1) & 0xFF
    return crc


def frame(flags, port, dlc, id_, data=b""):
    f = bytearray(16)
    f[1], f[2], f[3] = flags, port & 3, (dlc & 15) << 4
    f[4:8] = id_.to_bytes(4, "little")
    f[8:8 + len(data)] = data
    f[0] = crc8(f[1:16])
    return bytes(f)


def status_frame(port, tx_free, rx_free=64):
    # byte 1 CAN status, 4-7 lost, 8-11 balance, 12 rx free, 13 tx free, 14/15 error counts
    return frame(0, port, 10, 0, bytes([0, 0, 0, 0, rx_free, tx_free, 0, 0]))


def decode(f):
    port, dlc, raw = f[2] & 3, f[3] >> 4, int.from_bytes(f[4:8], "little")
    if dlc == 10:
        return ("status port=%d can=%02X lost=%d balance=%d rxfree=%d txfree=%d rxerr=%d txerr=%d"
                % (port, f[1], raw, int.from_bytes(f[8:12], "little"), f[12], f[13], f[14], f[15]))
    kind = "ext" if raw & EXT else "std"
    if dlc <= 8:
        return "port=%d %s id=%X dlc=%d data=%s" % (port, kind, raw & 0x1FFFFFFF, dlc, f[8:8 + dlc].hex(" "))
    if dlc == 9:
        return "port=%d %s id=%X remote" % (port, kind, raw & 0x1FFFFFFF)
    return "cmd dlc=%d flags=%02X port=%d id=%08X data=%s" % (dlc, f[1], port, raw, f[8:16].hex(" "))


class Gateway:
    def __init__(self, sock):
        self.sock, self.ids, self.cond, self.closed = sock, [], threading.Condition(), False
        self.used = 0  # received ids before this index were already waited for

    def receive(self):
        buf = b""
        while True:
            try:
                chunk = self.sock.recv(4096)
            except OSError:
                chunk = b""
            if not chunk:
                break
            buf += chunk
            while len(buf) >= 2:
                ok = len(buf) >= 16 and crc8(buf[1:16]) == buf[0]
                if not ok and buf[:2] == b"\xff\xff":
                    buf = buf[2:]  # the program's acknowledgement after each read
                    continue
                if len(buf) < 16:
                    break
                f, buf = buf[:16], buf[16:]
                print("rx " + decode(f) + ("" if ok else " (bad CRC: " + f.hex(" ") + ")"), flush=True)
                if f[3] >> 4 <= 9:
                    with self.cond:
                        self.ids.append(int.from_bytes(f[4:8], "little") & 0x1FFFFFFF)
                        self.cond.notify_all()
        print("connection closed", flush=True)
        with self.cond:
            self.closed = True
            self.cond.notify_all()

    def wait_for(self, id_):
        with self.cond:
            while True:
                if id_ in self.ids[self.used:]:
                    self.used = self.ids.index(id_, self.used) + 1
                    return True
                if self.closed:
                    return False
                self.cond.wait()

    def send(self, f):
        print("tx " + decode(f), flush=True)
        self.sock.sendall(f)

    def send_status(self, tx_free):
        for port in range(4):
            self.send(status_frame(port, tx_free))


def run_file(gw, path):
    with open(path) as fh:
        for n, line in enumerate(fh, 1):
            fields = line.split("#", 1)[0].split()
            if fields and fields[0].startswith("<"):
                if not gw.wait_for(int(fields.pop(0)[1:], 16)):
                    return
            if fields and fields[0].startswith("+"):
                time.sleep(int(fields.pop(0)[1:]) / 1000)
            if not fields:
                continue
            if len(fields) < 2:
                sys.exit("%s:%d: need PORT ID [DATA] or status N" % (path, n))
            if fields[0] == "status":
                gw.send_status(int(fields[1]))
                continue
            port, ids = int(fields[0], 16), fields[1].lower()
            id_ = int(ids.rstrip("x"), 16)
            if ids.endswith("x") or id_ > 0x7FF:
                id_ |= EXT
            if fields[2:] == ["r"]:
                gw.send(frame(0, port, 9, id_))
                continue
            data = bytes.fromhex("".join(fields[2:]))
            if len(data) > 8:
                sys.exit("%s:%d: more than 8 data bytes" % (path, n))
            gw.send(frame(0, port, len(data), id_, data))


def main():
    ap = argparse.ArgumentParser(description="CAN gateway stand-in (TCP client)")
    ap.add_argument("host")
    ap.add_argument("port", type=int)
    ap.add_argument("frames", nargs="?", help="text file of frames to send")
    ap.add_argument("--tx-free", type=int, default=64, help="tx mailboxes free in the status answer")
    ap.add_argument("--no-status", action="store_true", help="send no status answer at start")
    ap.add_argument("--stay", type=float, help="quit SEC seconds after the file (default: stay)")
    a = ap.parse_args()
    sock = socket.create_connection((a.host, a.port))
    sock.setsockopt(socket.IPPROTO_TCP, socket.TCP_NODELAY, 1)
    print("connected to %s:%d" % (a.host, a.port), flush=True)
    gw = Gateway(sock)
    rx = threading.Thread(target=gw.receive, daemon=True)
    rx.start()
    if not a.no_status:
        gw.send_status(a.tx_free)
    if a.frames:
        run_file(gw, a.frames)
    rx.join(a.stay)
    sock.close()


if __name__ == "__main__":
    try:
        main()
    except KeyboardInterrupt:
        pass
    except OSError as e:
        sys.exit("gateway: %s" % e)
