#!/usr/bin/env python3
"""Stand-in for the channel's content: makes the small catalogue that stubs/nginx.conf serves in
place of player.daltetec.com.au. Writes, under the folder given: playlist 94, one SMIL per episode
(three switch entries, highest bitrate first), a thumbnail per episode and small .flv files."""
import os
import struct
import sys

HOST = "http://player.daltetec.com.au"
# id, title, date, duration in ms, SMIL base, bitrates that the server holds
EPISODES = [
    ("101", "News: Morning Edition", "2010-06-01", 1530000, HOST + "/flv/", (1000, 300, 128)),
    ("103", "Cooking Pasta", "2010-05-10", 95000, "rtmp://127.0.0.1/vod/", (1000, 300, 128)),
    ("102", "AC/DC Live at the Hall", "2010-06-24", 605000,
     "rtmp://127.0.0.1/ondemand?auth=daltetec&amp;aifp=v001", (1000, 300, 128)),
    ("104", "Birds of the Bay", "2010-06-15", 3600000, "rtmp://127.0.0.1/vod/", (300, 128)),
]


def write(path, data):
    os.makedirs(os.path.dirname(path), exist_ok=True)
    with open(path, "wb") as f:
        f.write(data.encode() if isinstance(data, str) else data)


def bitmap(shade):
    width, height = 40, 24
    pixels = bytes([shade, 64, 255 - shade]) * width * height
    header = struct.pack("<IiiHHIIiiII", 40, width, height, 1, 24, 0, len(pixels), 0, 0, 0, 0)
    return b"BM" + struct.pack("<IHHI", 14 + len(header) + len(pixels), 0, 0, 14 + len(header)) + header + pixels


def tag(kind, millis, data):
    head = struct.pack(">B", kind) + struct.pack(">I", len(data))[1:] + struct.pack(">I", millis)[1:]
    return head + bytes([millis >> 24]) + b"\0\0\0" + data + struct.pack(">I", 11 + len(data))


def flv(marker):
    meta = b"\x02\x00\x0aonMetaData\x08" + struct.pack(">I", 1)
    meta += b"\x00\x08duration\x00" + struct.pack(">d", 1.9) + b"\x00\x00\x09"
    body = tag(18, 0, meta)
    for i in range(20):
        body += tag(9, i * 100, b"\x12" + marker.encode().ljust(1024, b"."))
    return b"FLV\x01\x01\x00\x00\x00\x09\x00\x00\x00\x00" + body


def main(root):
    videos = ""
    for number, (id, title, date, duration, base, held) in enumerate(EPISODES):
        videos += f"""  <video id="{id}" src="{HOST}/video/{id}">
    <title>{title}</title>
    <description>Episode {id} in full.</description>
    <broadcastDescription>Channel 94, {date}</broadcastDescription>
    <duration>{duration}</duration>
    <date>{date}</date>
    <media><image src="{HOST}/images/{id}.bmp"/></media>
  </video>
"""
        switch = "".join(f'      <video src="{id}_{rate}.flv" system-bitrate="{rate}000"/>\n' for rate in (1000, 300, 128))
        write(f"{root}/video/smil/index/standalone/{id}",
              f'<smil>\n  <head><meta base="{base}"/></head>\n  <body>\n    <switch>\n{switch}    </switch>\n  </body>\n</smil>\n')
        write(f"{root}/images/{id}.bmp", bitmap(60 * number))
        for rate in held:
            write(f"{root}/flv/{id}_{rate}.flv", flv(f"{id}_{rate}"))
    write(f"{root}/video/playlist/index/standalone/94", f"<playlist>\n{videos}</playlist>\n")


main(sys.argv[1])
