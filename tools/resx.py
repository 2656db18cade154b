#!/usr/bin/env python3
"""Writes a .resx whose entries are blank placeholders, for designer code that loads resources.

Usage: python3 tools/resx.py OUT.resx NAME=KIND [NAME=KIND ...]
KIND: imagelist:N[:WxH]  an ImageListStreamer of N blank images (16x16 unless given)
      icon              a blank 16x16 icon
      image             a blank 16x16 PNG bitmap
      text:VALUE        a string
The image list is written as the serialized ImageListStreamer that Windows Forms reads: 'MSFt', then
run-length pairs (count, byte) of the image-list header and a 24-bit bitmap of the images side by side.
"""
import base64, struct, sys


def lps(s):
    b = s.encode()
    n, out = len(b), b""
    while True:
        out += bytes([(n & 0x7F) | (0x80 if n > 0x7F else 0)])
        n >>= 7
        if not n:
            return out + b


def bmp24(w, h):
    stride = (w * 3 + 3) & ~3
    pixels = b"\xff" * (stride * h)
    info = struct.pack("<IiiHHIIiiII", 40, w, h, 1, 24, 0, 0, 0, 0, 0, 0)
    return b"BM" + struct.pack("<IHHI", 14 + 40 + len(pixels), 0, 0, 54) + info + pixels


def imagelist(n, w=16, h=16):
    head = b"IL" + struct.pack("<HHHHHHIH4h", 0x101, n, n, n, w, h, 0xFFFFFFFF, 0x18, -1, -1, -1, -1)
    raw, rle = head + bmp24(w * n, h), b""
    i = 0
    while i < len(raw):
        j = i
        while j < len(raw) and raw[j] == raw[i] and j - i < 255:
            j += 1
        rle += bytes([j - i, raw[i]])
        i = j
    data = b"MSFt" + rle
    lib = "System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089"
    nrbf = (b"\x00" + struct.pack("<iiii", 1, -1, 1, 0)
            + b"\x0c" + struct.pack("<i", 2) + lps(lib)
            + b"\x05" + struct.pack("<i", 1) + lps("System.Windows.Forms.ImageListStreamer")
            + struct.pack("<i", 1) + lps("Data") + b"\x07\x02" + struct.pack("<i", 2)
            + b"\x09" + struct.pack("<i", 3)
            + b"\x0f" + struct.pack("<ii", 3, len(data)) + b"\x02" + data + b"\x0b")
    return base64.b64encode(nrbf).decode()


def icon():
    bmp = bmp24(16, 16)[14:]
    info = struct.pack("<IiiHHIIiiII", 40, 16, 32, 1, 24, 0, 0, 0, 0, 0, 0)
    body = info + bmp[40:] + b"\x00" * (4 * 16)
    return base64.b64encode(struct.pack("<HHH", 0, 1, 1) + struct.pack("<BBBBHHII", 16, 16, 0, 0, 1, 24, len(body), 22) + body).decode()


def png():
    import zlib
    def chunk(t, d):
        return struct.pack(">I", len(d)) + t + d + struct.pack(">I", zlib.crc32(t + d))
    rows = b"".join(b"\x00" + b"\xff" * 48 for _ in range(16))
    return base64.b64encode(b"\x89PNG\r\n\x1a\n" + chunk(b"IHDR", struct.pack(">IIBBBBB", 16, 16, 8, 2, 0, 0, 0))
                            + chunk(b"IDAT", zlib.compress(rows)) + chunk(b"IEND", b"")).decode()


def entry(name, kind):
    if kind.startswith("imagelist:"):
        parts = kind.split(":")
        w, h = (int(v) for v in parts[2].split("x")) if len(parts) > 2 else (16, 16)
        return f'  <data name="{name}" mimetype="application/x-microsoft.net.object.binary.base64">\n    <value>{imagelist(int(parts[1]), w, h)}</value>\n  </data>\n'
    if kind == "icon":
        return f'  <data name="{name}" type="System.Drawing.Icon, System.Drawing" mimetype="application/x-microsoft.net.object.bytearray.base64">\n    <value>{icon()}</value>\n  </data>\n'
    if kind == "image":
        return f'  <data name="{name}" type="System.Drawing.Bitmap, System.Drawing" mimetype="application/x-microsoft.net.object.bytearray.base64">\n    <value>{png()}</value>\n  </data>\n'
    if kind.startswith("text:"):
        return f'  <data name="{name}" xml:space="preserve">\n    <value>{kind[5:]}</value>\n  </data>\n'
    sys.exit(f"unknown kind {kind}")


HEAD = """<?xml version="1.0" encoding="utf-8"?>
<root>
  <resheader name="resmimetype"><value>text/microsoft-resx</value></resheader>
  <resheader name="version"><value>2.0</value></resheader>
  <resheader name="reader"><value>System.Resources.ResXResourceReader, System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089</value></resheader>
  <resheader name="writer"><value>System.Resources.ResXResourceWriter, System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089</value></resheader>
"""

if __name__ == "__main__":
    if len(sys.argv) < 3:
        sys.exit(__doc__)
    with open(sys.argv[1], "w", newline="\r\n") as f:
        f.write(HEAD + "".join(entry(*a.split("=", 1)) for a in sys.argv[2:]) + "</root>\n")
