#!/usr/bin/env python3
"""Writes GalneVan's resources in their plainest working form: a blank placeholder image and icon, a
resx for My.Resources and one for every form whose Designer reads ComponentResourceManager
(each key it reads points at the placeholders), and the silent Sounds\\*.wav that AppSound plays.
The art of the real program is missing; run again after adding a form. Usage: python3 make-resources.py"""
import os, re, struct, zlib, glob, base64

SRC = os.path.join(os.path.dirname(os.path.abspath(__file__)), 'src')
RES = os.path.join(SRC, 'Resources')

def png(w, h):
    raw = b''.join(b'\x00' + b'\xff\xff\xff' * w for _ in range(h))
    def chunk(t, d):
        return struct.pack('>I', len(d)) + t + d + struct.pack('>I', zlib.crc32(t + d) & 0xffffffff)
    return (b'\x89PNG\r\n\x1a\n' + chunk(b'IHDR', struct.pack('>IIBBBBB', w, h, 8, 2, 0, 0, 0))
            + chunk(b'IDAT', zlib.compress(raw)) + chunk(b'IEND', b''))

def ico(n):
    # One n x n 32-bit image, transparent: BITMAPINFOHEADER (double height for the AND mask).
    bmp = struct.pack('<IiiHHIIiiII', 40, n, n * 2, 1, 32, 0, 0, 0, 0, 0, 0) + b'\x00' * (n * n * 4) + b'\x00' * (((n + 31) // 32) * 4 * n)
    return struct.pack('<HHH', 0, 1, 1) + struct.pack('<BBBBHHII', n, n, 0, 0, 1, 32, len(bmp), 22) + bmp

def bmp(w, h, bpp, pixels, palette=b''):
    off = 14 + 40 + len(palette)
    return (b'BM' + struct.pack('<IHHI', off + len(pixels), 0, 0, off)
            + struct.pack('<IiiHHIIiiII', 40, w, h, 1, bpp, 0, 0, 3780, 3780, 0, 0) + palette + pixels)

def image_stream(n, size=16):
    # An ImageList's ImageStream with n blank size x size images, four a row: the image list
    # layout (header, 32-bit strip, 1-bit mask), run-length coded behind "MSFt", as the Data
    # byte array of a binary-serialized System.Windows.Forms.ImageListStreamer.
    w, h = 4 * size, -(-n // 4) * size
    raw = (b'IL' + struct.pack('<6HIH4h', 0x101, n, n, 4, size, size, 0xFFFFFFFF, 0x21, -1, -1, -1, -1)
           + bmp(w, h, 32, bytes(w * h * 4)) + bmp(w, h, 1, b'\xff' * (w // 8 * h), b'\x00\x00\x00\xff\xff\xff\xff\xff'))
    data = bytearray(b'MSFt')
    for m in re.finditer(rb'(.)\1{0,254}', raw, re.S):
        data += bytes([len(m.group(0)), raw[m.start()]])
    asm = b'System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089'
    cls = b'System.Windows.Forms.ImageListStreamer'
    return (bytes.fromhex('0001000000ffffffff01000000000000000c02000000') + bytes([len(asm)]) + asm
            + bytes.fromhex('0501000000') + bytes([len(cls)]) + cls + bytes.fromhex('0100000004') + b'Data'
            + bytes.fromhex('07020200000009030000000f03000000') + struct.pack('<I', len(data)) + b'\x02' + data + b'\x0b')

def wav():
    data = b'\x00\x00' * 800  # 0.1 s of silence, 8 kHz mono 16-bit
    fmt = struct.pack('<HHIIHH', 1, 1, 8000, 16000, 2, 16)
    return b'RIFF' + struct.pack('<I', 4 + 8 + len(fmt) + 8 + len(data)) + b'WAVE' + b'fmt ' + struct.pack('<I', len(fmt)) + fmt + b'data' + struct.pack('<I', len(data)) + data

BITMAP = 'System.Drawing.Bitmap, System.Drawing, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a'
ICON = 'System.Drawing.Icon, System.Drawing, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a'
HEAD = '''<?xml version="1.0" encoding="utf-8"?>
<!-- Written by GalneVan/make-resources.py: blank placeholders where the art is missing. -->
<root>
  <resheader name="resmimetype"><value>text/microsoft-resx</value></resheader>
  <resheader name="version"><value>2.0</value></resheader>
  <resheader name="reader"><value>System.Resources.ResXResourceReader, System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089</value></resheader>
  <resheader name="writer"><value>System.Resources.ResXResourceWriter, System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089</value></resheader>
  <assembly alias="System.Windows.Forms" name="System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" />
'''

def resx(path, entries):
    rel = os.path.relpath(RES, os.path.dirname(path)).replace('/', '\\')
    def data(name, kind):
        if isinstance(kind, int):  # an ImageList's ImageStream: the number of its images
            return ('  <data name="%s" mimetype="application/x-microsoft.net.object.binary.base64">\n    <value>%s</value>\n  </data>\n'
                    % (name, base64.b64encode(image_stream(kind)).decode()))
        return ('  <data name="%s" type="System.Resources.ResXFileRef, System.Windows.Forms">\n    <value>%s\\%s;%s</value>\n  </data>\n'
                % (name, rel, 'blank.ico' if kind == ICON else 'blank.png', kind))
    body = ''.join(data(name, kind) for name, kind in entries)
    with open(path, 'w', newline='\r\n') as f:
        f.write(HEAD + body + '</root>\n')

os.makedirs(RES, exist_ok=True)
open(os.path.join(RES, 'blank.png'), 'wb').write(png(1, 1))
open(os.path.join(RES, 'blank.ico'), 'wb').write(ico(16))

# My.Resources: the name each property of My/Resources/Resources.Designer.vb reads.
designer = open(os.path.join(SRC, 'My', 'Resources', 'Resources.Designer.vb')).read()
entries = [(name, ICON if typ == 'Icon' else BITMAP) for typ, name in
           re.findall(r'Property \w+\(\) As System\.Drawing\.(\w+)\s+Get\s+Dim obj As Object = ResourceManager\.GetObject\("([^"]+)"', designer)]
resx(os.path.join(SRC, 'My', 'Resources', 'Resources.resx'), entries)

# Each form's ComponentResourceManager: the resx is named after the type the Designer passes.
# An ImageList's ImageStream holds a blank image for each key that the Designer names.
forms = {}
for f in glob.glob(os.path.join(SRC, '*.[vV][bB]')):
    text = open(f, encoding='utf-8-sig', errors='replace').read()
    # A file may hold more than one form: each reads the keys that follow its own manager.
    parts = re.split(r'ComponentResourceManager\(GetType\((\w+)\)\)', text)
    for form, part in zip(parts[1::2], parts[2::2]):
        keys = forms.setdefault(form, {})
        for key, typ in re.findall(r'resources\.GetObject\("([^"]+)"\), *(?:System\.(?:Drawing|Windows\.Forms)\.)?(\w+)\)', part):
            if key.endswith('.ImageStream'):
                keys[key] = len(re.findall(r'\b%s\.Images\.SetKeyName\(' % re.escape(key[:-len('.ImageStream')]), part))
                continue
            keys[key] = ICON if typ == 'Icon' else BITMAP
for typ, keys in sorted(forms.items()):
    resx(os.path.join(SRC, typ + '.resx'), sorted(keys.items()))

# The sounds AppSound plays from Sounds\ beside the exe.
os.makedirs(os.path.join(SRC, 'Sounds'), exist_ok=True)
for name in re.findall(r'"Sounds\\\\?([^"]+\.wav)"', open(os.path.join(SRC, 'AppSound.vb')).read()):
    open(os.path.join(SRC, 'Sounds', name), 'wb').write(wav())
