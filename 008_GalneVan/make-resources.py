#!/usr/bin/env python3
"""Writes 008's resources in their plainest working form: a blank placeholder image and icon, a
resx for My.Resources and one for every form whose Designer reads ComponentResourceManager
(each key it reads points at the placeholders), and the silent Sounds\\*.wav that AppSound plays.
The art of the real program is missing; run again after adding a form. Usage: python3 make-resources.py"""
import os, re, struct, zlib, glob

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

def wav():
    data = b'\x00\x00' * 800  # 0.1 s of silence, 8 kHz mono 16-bit
    fmt = struct.pack('<HHIIHH', 1, 1, 8000, 16000, 2, 16)
    return b'RIFF' + struct.pack('<I', 4 + 8 + len(fmt) + 8 + len(data)) + b'WAVE' + b'fmt ' + struct.pack('<I', len(fmt)) + fmt + b'data' + struct.pack('<I', len(data)) + data

BITMAP = 'System.Drawing.Bitmap, System.Drawing, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a'
ICON = 'System.Drawing.Icon, System.Drawing, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a'
HEAD = '''<?xml version="1.0" encoding="utf-8"?>
<!-- Written by 008_GalneVan/make-resources.py: blank placeholders where the art is missing. -->
<root>
  <resheader name="resmimetype"><value>text/microsoft-resx</value></resheader>
  <resheader name="version"><value>2.0</value></resheader>
  <resheader name="reader"><value>System.Resources.ResXResourceReader, System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089</value></resheader>
  <resheader name="writer"><value>System.Resources.ResXResourceWriter, System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089</value></resheader>
  <assembly alias="System.Windows.Forms" name="System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" />
'''

def resx(path, entries):
    rel = os.path.relpath(RES, os.path.dirname(path)).replace('/', '\\')
    body = ''.join('  <data name="%s" type="System.Resources.ResXFileRef, System.Windows.Forms">\n    <value>%s\\%s;%s</value>\n  </data>\n'
                   % (name, rel, 'blank.ico' if kind == ICON else 'blank.png', kind) for name, kind in entries)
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
# An ImageList's ImageStream is left out: its serialized form can't be written here, and a form
# whose resx lacks it starts with an empty image list.
forms = {}
for f in glob.glob(os.path.join(SRC, '*.[vV][bB]')):
    text = open(f, encoding='utf-8-sig', errors='replace').read()
    m = re.search(r'ComponentResourceManager\(GetType\((\w+)\)\)', text)
    if not m:
        continue
    keys = forms.setdefault(m.group(1), {})
    for key, typ in re.findall(r'resources\.GetObject\("([^"]+)"\), *(?:System\.(?:Drawing|Windows\.Forms)\.)?(\w+)\)', text):
        if key.endswith('.ImageStream'):
            continue
        keys[key] = ICON if typ == 'Icon' else BITMAP
for typ, keys in sorted(forms.items()):
    resx(os.path.join(SRC, typ + '.resx'), sorted(keys.items()))

# The sounds AppSound plays from Sounds\ beside the exe.
os.makedirs(os.path.join(SRC, 'Sounds'), exist_ok=True)
for name in re.findall(r'"Sounds\\\\?([^"]+\.wav)"', open(os.path.join(SRC, 'AppSound.vb')).read()):
    open(os.path.join(SRC, 'Sounds', name), 'wb').write(wav())
