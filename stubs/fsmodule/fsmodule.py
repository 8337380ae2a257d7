#!/usr/bin/env python3
"""Stand-in for the remote module of SyraVik's node window, Remote tab (a device).

It is not the module: it connects as a TCP client to the program's file server (clsFileSOCK,
TCP 10003), introduces itself (CONNECT), and answers the program's requests with the FS_HEAD
frames of modFileSOCK, from a folder: INFO_ALL, NV-RAM pages 0-3 (nv.bin, 2048 bytes, created
empty; an update of page 0 is stored), the file masks given, the directory of a mask (files named
8 hex digits + extension), read, write, delete (files of the folder), CRC32 (as modBoot's), the
firmware update (it disconnects, as the module restarts). It prints every frame it receives.

Frame: pd = 7C, pc, comm, mask, info (4 bytes LE), len (2 bytes LE), data, 7C, and one more 7C
when that makes the length odd.

Usage: fsmodule.py [--name SV:0000000100000002] [--masks '*.LOG/RD;*.BIN/WR'] host port folder
"""
import argparse
import os
import socket
import struct
import sys

RS = 0x7C
CONNECT, INFO_ALL, NV0, NV3 = 0x01, 0x03, 0x08, 0x0B
CRC, ALL_MASK, DIR_MASK, READ, WRITE, DELETE = 0x0F, 0x10, 0x11, 0x20, 0x40, 0x80
FW_FORCE, FW_SOFT, DISCONNECT = 0xC0, 0xC1, 0xFF
OK, REQUEST, CONFIRM, ERROR = 0, 1, 8, 64


def crc32(data, crc=0):
    for b in data:
        crc ^= b
        for _ in range(8):
            crc = (crc >> 1) ^ 0xEDB88320 if crc & 1 else crc >> 1
    return crc


def frame(comm, mask=OK, info=0, data=b""):
    f = bytes([RS, 0, comm, mask]) + struct.pack("<IH", info, len(data)) + data + bytes([RS])
    return f + bytes([RS]) if len(f) % 2 else f


class Module:
    def __init__(self, sock, folder, name, masks):
        self.sock, self.folder, self.name, self.masks = sock, folder, name, masks
        self.nv_path = os.path.join(folder, "nv.bin")
        if not os.path.exists(self.nv_path):
            with open(self.nv_path, "wb") as f:
                f.write(bytes(2048))
        self.file, self.buf, self.crc = None, b"", 0

    def send(self, comm, mask=OK, info=0, data=b""):
        self.sock.sendall(frame(comm, mask, info, data))

    def frames(self):
        while True:
            chunk = self.sock.recv(4096)
            if not chunk:
                return
            self.buf += chunk
            while True:
                while self.buf and self.buf[0] != RS:
                    self.buf = self.buf[1:]
                if len(self.buf) > 1 and self.buf[1] == RS:
                    self.buf = self.buf[1:]
                    continue
                if len(self.buf) < 10:
                    break
                comm, mask, info, n = self.buf[2], self.buf[3], *struct.unpack("<IH", self.buf[4:10])
                if len(self.buf) < 11 + n:
                    break
                ok, data = self.buf[10 + n] == RS, self.buf[10:10 + n]
                self.buf = self.buf[11 + n:]
                if ok:
                    yield comm, mask, info, data

    def path(self, data):
        return os.path.join(self.folder, os.path.basename(data.rstrip(b"\0").decode("ascii", "replace")))

    def handle(self, comm, mask, info, data):
        if comm == INFO_ALL:
            self.send(INFO_ALL, data=b"Module".ljust(16, b"\0") + b"1.00" + b"0001")
        elif NV0 <= comm <= NV3:
            with open(self.nv_path, "r+b") as f:
                if mask & CONFIRM and len(data) == 512:
                    f.seek((comm - NV0) * 512)
                    f.write(data)
                f.seek((comm - NV0) * 512)
                self.send(comm, data=f.read(512))
        elif comm == ALL_MASK:
            self.send(ALL_MASK, data=self.masks.encode() + b"\0")
        elif comm == DIR_MASK:
            ext = data.decode("ascii", "replace").rsplit(".", 1)[-1].upper()
            names, sizes = b"", b""
            for fn in sorted(os.listdir(self.folder)):
                stem, _, e = fn.partition(".")
                if e.upper() == ext and len(stem) == 8:
                    try:
                        names += struct.pack("<I", int(stem, 16))
                    except ValueError:
                        continue
                    sizes += struct.pack("<i", os.path.getsize(os.path.join(self.folder, fn)))
            self.send(DIR_MASK, info=len(names) // 4, data=names + sizes)
        elif comm == READ:
            if mask == REQUEST:                       # open: the data is the file name
                self.file = self.path(data)
                if not os.path.isfile(self.file):
                    self.send(READ, ERROR)
                    return True
            with open(self.file, "rb") as f:           # a block from the offset asked
                f.seek(info)
                block = f.read(512)
            if block:
                self.send(READ, OK, info, block)
            else:
                with open(self.file, "rb") as f:
                    self.send(CRC, OK, crc32(f.read()))
        elif comm == WRITE:
            if not data or mask == REQUEST:            # open (create)
                self.file = self.path(data)
                open(self.file, "wb").close()
            else:
                with open(self.file, "r+b") as f:
                    f.seek(info)
                    f.write(data)
            self.send(WRITE, OK)
        elif comm == CRC:
            with open(self.file, "rb") as f:
                self.send(CRC, OK, crc32(f.read()))
        elif comm == DELETE:
            p = self.path(data)
            if os.path.isfile(p):
                os.remove(p)
                self.send(DELETE, OK)
            else:
                self.send(DELETE, ERROR)
        elif comm in (FW_FORCE, FW_SOFT, DISCONNECT):
            self.send(DISCONNECT)
            return False
        return True


def main():
    ap = argparse.ArgumentParser(description="remote module stand-in (TCP client of clsFileSOCK)")
    ap.add_argument("--name", default="SV:0000000100000002")
    ap.add_argument("--masks", default="*.LOG/RD;*.BIN/WR")
    ap.add_argument("host")
    ap.add_argument("port", type=int)
    ap.add_argument("folder")
    a = ap.parse_args()
    os.makedirs(a.folder, exist_ok=True)
    sock = socket.create_connection((a.host, a.port))
    print("connected to %s:%d" % (a.host, a.port), flush=True)
    m = Module(sock, a.folder, a.name, a.masks)
    m.send(CONNECT, data=a.name.encode())
    for comm, mask, info, data in m.frames():
        print("rx comm=%02X mask=%02X info=%d len=%d %s" % (comm, mask, info, len(data), data[:32].hex(" ")), flush=True)
        if comm != OK and m.handle(comm, mask, info, data) is False:
            break
    sock.close()
    print("connection closed", flush=True)


if __name__ == "__main__":
    try:
        main()
    except KeyboardInterrupt:
        pass
    except OSError as e:
        sys.exit("fsmodule: %s" % e)
