#!/usr/bin/env python3
"""Prints blank placeholder <data> entries for a .resx.
  resx_blank.py head                          -> the resx header (close the file with </root>)
  resx_blank.py bitmap NAME [W H]             -> white 24-bit Bitmap (default 16x16)
  resx_blank.py icon NAME                     -> white 16x16 Icon
  resx_blank.py imagestream NAME COUNT [SIZE] -> ImageListStreamer of COUNT white SIZExSIZE images"""
import base64, struct, sys
def bmp(w, h):
    px = b'\xff' * (((w * 3 + 3) // 4 * 4) * h)
    return b'BM' + struct.pack('<IHHI', 54 + len(px), 0, 0, 54) + struct.pack('<IiiHHIIiiII', 40, w, h, 1, 24, 0, 0, 0, 0, 0, 0) + px
def ico(s=16):
    b = bmp(s, s)[14:]
    b = b[:8] + struct.pack('<i', 2 * s) + b[12:] + bytes(((s + 31) // 32 * 4) * s)
    return struct.pack('<HHHBBBBHHII', 0, 1, 1, s, s, 0, 0, 1, 24, len(b), 22) + b
def s7(t):
    return bytes([len(t)]) + t.encode()
def ils(n, s=16):  # ImageList stream: 'MSFt' + RLE(28-byte IL header + bitmap of 4 images a row), in a BinaryFormatter record
    raw = b'IL' + struct.pack('<HHHHHHIH4h', 0x101, n, n, 4, s, s, 0xFFFFFFFF, 0x18, -1, -1, -1, -1) + bmp(4 * s, (n + 3) // 4 * s)
    rle, i = bytearray(b'MSFt'), 0
    while i < len(raw):
        j = i
        while j < len(raw) and j - i < 255 and raw[j] == raw[i]: j += 1
        rle += bytes((j - i, raw[i])); i = j
    return (b'\0' + struct.pack('<iiii', 1, -1, 1, 0) + b'\x0c' + struct.pack('<i', 2)
            + s7('System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089')
            + b'\x05' + struct.pack('<i', 1) + s7('System.Windows.Forms.ImageListStreamer') + struct.pack('<i', 1) + s7('Data')
            + b'\x07\x02' + struct.pack('<i', 2) + b'\x09' + struct.pack('<i', 3)
            + b'\x0f' + struct.pack('<ii', 3, len(rle)) + b'\x02' + bytes(rle) + b'\x0b')
def entry(name, data, typ=None):
    s = base64.b64encode(data).decode()
    t = f' type="{typ}, System.Drawing" mimetype="application/x-microsoft.net.object.bytearray.base64"' if typ else ' mimetype="application/x-microsoft.net.object.binary.base64"'
    return f'  <data name="{name}"{t}>\n    <value>\n' + '\n'.join('        ' + s[i:i + 80] for i in range(0, len(s), 80)) + '\n</value>\n  </data>'
a = sys.argv[1:]
if a[0] == 'head':
    W = 'System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089'
    print(f'<?xml version="1.0" encoding="utf-8"?>\n<root>\n  <resheader name="resmimetype"><value>text/microsoft-resx</value></resheader>\n'
          f'  <resheader name="version"><value>2.0</value></resheader>\n  <resheader name="reader"><value>System.Resources.ResXResourceReader, {W}</value></resheader>\n'
          f'  <resheader name="writer"><value>System.Resources.ResXResourceWriter, {W}</value></resheader>\n  <assembly alias="System.Windows.Forms" name="{W}" />')
elif a[0] == 'bitmap': print(entry(a[1], bmp(*map(int, a[2:4])) if len(a) > 3 else bmp(16, 16), 'System.Drawing.Bitmap'))
elif a[0] == 'icon': print(entry(a[1], ico(), 'System.Drawing.Icon'))
elif a[0] == 'imagestream': print(entry(a[1], ils(int(a[2]), int(a[3]) if len(a) > 3 else 16)))
