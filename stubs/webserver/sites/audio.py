# Sound for the stand-in media servers (web radio streams, YouTube's media): a text spoken by
# espeak-ng, then a soft tone up to the wanted length, encoded as MP3 by lame. Each sound is
# made once and kept in <state>/media/. Used by radio.py and youtube.py.

import array
import hashlib
import math
import wave


def spoken_mp3(text, seconds, tone_hz=440, voice="it"):
    """MP3 bytes: text spoken, then a tone of tone_hz until `seconds` have passed."""
    key = hashlib.sha1(("%s|%s|%s|%s" % (text, seconds, tone_hz, voice)).encode("utf-8")).hexdigest()
    folder = os.path.join(STATE_DIR, "media")
    os.makedirs(folder, exist_ok=True)
    target = os.path.join(folder, key + ".mp3")
    if not os.path.exists(target):
        with tempfile.TemporaryDirectory() as tmp:
            spoken = os.path.join(tmp, "spoken.wav")
            subprocess.run(["espeak-ng", "-v", voice, "-w", spoken, text], check=True,
                           stdout=subprocess.DEVNULL, stderr=subprocess.DEVNULL)
            with wave.open(spoken, "rb") as w:
                rate, width, channels = w.getframerate(), w.getsampwidth(), w.getnchannels()
                frames = w.readframes(w.getnframes())
            samples = array.array("h", frames)
            step = 2 * math.pi * tone_hz / rate
            samples.extend(int(2500 * math.sin(step * i))
                           for i in range(max(0, int(seconds * rate * channels) - len(samples))))
            whole = os.path.join(tmp, "whole.wav")
            with wave.open(whole, "wb") as w:
                w.setnchannels(channels)
                w.setsampwidth(width)
                w.setframerate(rate)
                w.writeframes(samples.tobytes())
            subprocess.run(["lame", "--quiet", "-b", "32", whole, target + ".tmp"], check=True)
            os.replace(target + ".tmp", target)
    with open(target, "rb") as f:
        return f.read()


def media_response(req, body, content_type):
    """The whole body, or the bytes asked for by the query field `range=a-b` (as YouTube's media
    servers take it: answered 200) or by a `Range: bytes=a-b` header (answered 206)."""
    m = re.fullmatch(r"(\d*)-(\d*)", req.arg("range"))
    header = not m
    if header:
        m = re.fullmatch(r"bytes=(\d*)-(\d*)", (req.headers.get("Range") or "").strip())
    if not m or m.group(1) == m.group(2) == "":
        return Response(body, 200, content_type, {"Accept-Ranges": "bytes"})
    if m.group(1) == "":
        start, end = max(0, len(body) - int(m.group(2))), len(body) - 1
    else:
        start, end = int(m.group(1)), min(int(m.group(2) or len(body) - 1), len(body) - 1)
    if start >= len(body) or start > end:
        return Response(b"", 416, content_type, {"Content-Range": "bytes */%d" % len(body)})
    if not header:
        return Response(body[start:end + 1], 200, content_type)
    return Response(body[start:end + 1], 206, content_type,
                    {"Accept-Ranges": "bytes", "Content-Range": "bytes %d-%d/%d" % (start, end, len(body))})
