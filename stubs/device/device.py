#!/usr/bin/env python3
"""Stand-in for the braille embosser (the "device", MB) that MB-Comm talks to.

This is NOT the real device. It is a small program, Python 3 standard library only, that
plays the device's side of the serial protocol as MB-Comm's code reads it, so that the
program can be run and tested on Linux without the hardware:

* it opens a pseudo-terminal and lists the slave under HKLM\\Hardware\\Devicemap\\Serialcomm
  in Mono's registry store (``$MONO_REGISTRY_PATH/LocalMachine/hardware/devicemap/
  serialcomm/values.xml``; Mono keeps one lower-case folder per key), so PortSelect offers it;
  the value is removed again on exit (SIGTERM/SIGINT);
* optionally it serves the same protocol on 127.0.0.1:PORT (``--tcp``), one session per
  accepted connection, for the internet route through the Network Adapter;
* it answers the commands (``{{keyword}}`` or ``{keyword}``) with replies shaped as
  Module1.vb / FrmTerminal*.vb / MBDirView.vb parse them, computed from its own state:
  files kept in memory, settings, embosser on/off, boot-mode flashing;
* with ``--mimic`` it plays the second device (the Mimic) instead: it takes text files sent
  to it and, on SIGUSR1 (its "send" key), sends its current file to the PC.

Run ``python3 device.py --help`` for the options. The reply shapes are described next to
the code that builds them.
"""

import argparse
import collections
import errno
import fcntl
import heapq
import itertools
import os
import re
import select
import signal
import socket
import sys
import termios
import time
import tty
import xml.etree.ElementTree as ET

# --------------------------------------------------------------------------------------------
# Constants taken from the client code
# --------------------------------------------------------------------------------------------

# Send_PCON_Command (FrmTerminal.Menus.vb) decodes the byte after "PC": these are the mode codes.
# The second of each pair is the ">40" variant (MB25C in the client: VCH1, language digit).
MODES = collections.OrderedDict([
    ("normal", None),            # the code table number is sent instead
    ("test-sounds", (32, 42)),
    ("test-software", (33, 43)),
    ("program-software", (34, 44)),
    ("program-sounds", (35, 45)),
    ("boot-loader", (46, 47)),   # 47: boot loader that keeps double braces
])
MODE_ALIASES = {
    "normal": "normal", "testsounds": "test-sounds", "testsoftware": "test-software",
    "programsoftware": "program-software", "programsounds": "program-sounds",
    "bload": "boot-loader", "bootloader": "boot-loader", "boot": "boot-loader",
}
SOUND_MODES = ("test-sounds", "program-sounds")

# TextParser.Parse: "{PC" + one byte + "}" in device output.
PC_FINISHED = b"{PC\xfd}"    # 253: end of a file sent by "pr" (ReceiveFinished = True)
PC_NUL = b"{PC\xfc}"         # 252: a NUL inside the data
PC_SUB = b"{PC\xfb}"         # 251: a chr(26) inside the data

# Boot-mode state bytes (HandleIncommingDataBuffer: flash_wait = first byte of a chunk).
ST_BUSY = 1        # still working (erase progress)
ST_ERASED = 2      # "flash" done: buffer erased, send "flash<size><sum>0" / sound data
ST_READY = 3       # ready for the binary
ST_OK = 4          # VCH accepted / data written
ST_REFUSED = 5     # VCH refused (upgrade error) / data checksum error

# DirCmd / FreeCmd digit codes: "#" then A..J for 1..9,0; the French table when language 3.
LETTER_DIGITS = "JABCDEFGHI"
FRENCH_DIGITS = "#*<%?:$]\\["

PORT_NAMES = ("s1", "s2", "usb", "cs", "ss")
NEW_FAMILY_LINKS = ("s1", "s2", "usb")
OLD_FAMILY_LINKS = ("cs", "ss")
ROUTE_INDEX = {"s1": 0, "s2": 1, "usb": 2, "cs": 0, "ss": 1}   # pcr routing entries; 3 = embosser

# Keywords the device knows (first word of a command, lower case). Anything else inside a
# file transfer is kept as data; outside one it is ignored.
KNOWN = set("""
pc pcr ver build dir free del undel rename pr emb memb em nw ww chat board begin end append
fm fe fwd fgr std save reportc reports reportd vch vch1 foff mr hp alt ce ra lm lmh rm rmh tm
bm tsh tc ls cor man np pn pbell rmbell show ku gf ms cr bgr bsh blit fsh flit key epd a
s1 s2 usb cs ss bs1 bs2 busb bcs bss
""".split())

DEFAULT_FILES = collections.OrderedDict([
    ("HELLO.TXT", b"Hello from the device stand-in.\r\nThis file lives in its memory.\r\n"),
    ("SHOPPING", b"bread\r\nmilk\r\napples\r\n"),
    ("POEM.BRL", b",A ,POEM\r\n,\"O ROSE1 \"? >T SICK4\r\n"),
])


def now():
    return time.monotonic()


# --------------------------------------------------------------------------------------------
# Mono registry store
# --------------------------------------------------------------------------------------------

class MonoRegistryValue:
    """One string value in Mono's on-disk registry (machine hive).

    Mono's UnixRegistryApi keeps each key as a folder, named in lower case, under
    <store>/LocalMachine/..., with the key's values in values.xml:
        <values>
        <value name="\\Device\\StandIn0" type="string">/dev/pts/3</value>
        </values>
    Other values in the same file (other stand-ins) are kept; a folder lock serialises
    the read-modify-write between stand-ins.
    """

    KEY_PATH = ("LocalMachine", "hardware", "devicemap", "serialcomm")

    def __init__(self, store, name, data):
        self.dir = os.path.join(store, *self.KEY_PATH)
        self.file = os.path.join(self.dir, "values.xml")
        self.name = name
        self.data = data
        self.written = False

    def _update(self, change):
        os.makedirs(self.dir, exist_ok=True)
        lock = os.open(self.dir, os.O_RDONLY)
        try:
            fcntl.flock(lock, fcntl.LOCK_EX)
            root = None
            if os.path.exists(self.file):
                try:
                    root = ET.parse(self.file).getroot()
                except ET.ParseError:
                    root = None
            if root is None or root.tag != "values":
                root = ET.Element("values")
            for el in list(root):
                if el.tag == "value" and el.get("name") == self.name:
                    root.remove(el)
            change(root)
            if len(root) == 0:
                if os.path.exists(self.file):
                    os.unlink(self.file)
                return
            text = "<values>\n" + "".join(
                ET.tostring(el, encoding="unicode").strip() + "\n" for el in root) + "</values>\n"
            tmp = self.file + ".%d.tmp" % os.getpid()
            with open(tmp, "w", encoding="utf-8") as f:
                f.write(text)
            os.replace(tmp, self.file)
        finally:
            fcntl.flock(lock, fcntl.LOCK_UN)
            os.close(lock)

    def write(self):
        def add(root):
            el = ET.SubElement(root, "value", {"name": self.name, "type": "string"})
            el.text = self.data
        self._update(add)
        self.written = True

    def remove(self):
        if self.written:
            self.written = False
            self._update(lambda root: None)


# --------------------------------------------------------------------------------------------
# Log
# --------------------------------------------------------------------------------------------

class Log:
    """--log FILE: one event a line, "EVENT<TAB>details", data shown as Python bytes reprs."""

    def __init__(self, path, verbose):
        self.f = open(path, "a", encoding="utf-8") if path else None
        self.verbose = verbose

    def __call__(self, event, *details):
        line = "\t".join([event] + [d if isinstance(d, str) else repr(d) for d in details])
        if self.f:
            self.f.write(line + "\n")
            self.f.flush()
        if self.verbose:
            sys.stderr.write("device: " + line + "\n")
            sys.stderr.flush()


# --------------------------------------------------------------------------------------------
# Links: the pty master and TCP connections
# --------------------------------------------------------------------------------------------

class Link:
    """A byte pipe to the PC (the pty master or a TCP connection) with an output queue.
    Output is dropped while the PC has the port closed."""

    def __init__(self, device, fd, kind):
        self.device = device
        self.fd = fd
        self.kind = kind            # "pty" or "tcp"
        self.out = collections.deque()
        self.open = True
        self.session = None

    def queue(self, data):
        if data and self.open:
            self.out.append(bytes(data))

    def wants_write(self):
        return self.open and bool(self.out)

    def flush(self):
        while self.out:
            chunk = self.out[0]
            try:
                n = os.write(self.fd, chunk)
            except BlockingIOError:
                return
            except OSError:
                self.out.clear()
                return
            if n < len(chunk):
                self.out[0] = chunk[n:]
                return
            self.out.popleft()


class PtyLink(Link):
    def __init__(self, device):
        master, slave = os.openpty()
        self.path = os.ttyname(slave)
        tty.setraw(master)
        tty.setraw(slave)
        attrs = termios.tcgetattr(slave)
        attrs[3] &= ~(termios.ECHO | termios.ECHONL | termios.ICANON)
        termios.tcsetattr(slave, termios.TCSANOW, attrs)
        os.close(slave)
        fl = fcntl.fcntl(master, fcntl.F_GETFL)
        fcntl.fcntl(master, fcntl.F_SETFL, fl | os.O_NONBLOCK)
        super().__init__(device, master, "pty")
        # The slave is not open until MB-Comm opens the port. A read then gives EIO; the
        # link is "closed" and polled until the port is opened again.
        self.open = False
        self.next_probe = 0.0
        self.kept_transfer = None

    def probe(self):
        """While no program has the slave open, try a read every 0.1 s."""
        t = now()
        if self.open or t < self.next_probe:
            return
        self.next_probe = t + 0.1
        try:
            data = os.read(self.fd, 4096)
        except BlockingIOError:
            self._opened()
            return
        except OSError as e:
            if e.errno == errno.EIO:
                return
            raise
        self._opened()
        if data:
            self.session.feed(data)

    def _opened(self):
        self.open = True
        self.device.log("PORT", "opened", self.path)
        self.session = self.device.new_session(self)
        # A serial line has no close: a file transfer begun before the PC reopened its port
        # (EmbossFile does, after "begin") goes on in the new session.
        self.session.transfer, self.kept_transfer = self.kept_transfer, None

    def closed(self):
        """The program closed the port: drop what was still queued both ways, so a new open
        starts clean (a pty keeps unread bytes across close and open); an open file transfer
        is kept for it."""
        self.open = False
        self.out.clear()
        try:
            termios.tcflush(self.fd, termios.TCIOFLUSH)
        except termios.error:
            pass
        if self.session:
            self.kept_transfer = self.session.transfer
            self.session.close()
            self.session = None
        self.next_probe = now() + 0.1
        self.device.log("PORT", "closed", self.path)


# --------------------------------------------------------------------------------------------
# Device state shared by all links
# --------------------------------------------------------------------------------------------

class Settings:
    """The settings the pcr report carries (field order as NVersionRout1 reads them)."""

    def __init__(self, a):
        self.code_table = a.code_table
        self.right = 40
        self.left = 1
        self.pitch5 = 5          # pcr sends the pitch divided by 5 (client: * 5)
        self.form = 11
        self.page = 28
        self.line = 1
        self.top = 1
        self.language = a.language
        self.grade1 = 1          # stored values; pcr sends them one higher
        self.lang1 = a.lang1
        self.grade2 = 0
        self.lang2 = a.lang1

    def copy_from(self, other):
        self.__dict__.update(other.__dict__)


class Device:
    def __init__(self, a, log):
        self.a = a
        self.log = log
        self.mimic = a.mimic
        self.family = a.family
        self.mode = a.mode
        self.links_accepted = set(a.link)
        self.version = a.version
        self.serial = a.serial
        self.hw = a.hw_version
        self.lang_digit = a.lang_digit
        self.option = a.option
        self.build = a.build
        self.capacity = a.memory
        self.files = collections.OrderedDict()
        self.deleted = None                  # (name, data) for undel
        self.embossing = a.embossing == "on"
        self.routes = {"s1": False, "s2": False, "usb": False, "cs": False, "ss": False}
        self.back = [0, 0, 0, 0]
        self.fwd = [0, 0, 0, 0]
        self.chat = False                    # "chat": typed text is echoed
        self.board = False                   # "board": chat without echo (firmware >= 80)
        self.network = False
        self.word_wrap = True
        self.forward = False                 # "fe" toggles, "fwd off"/"std ft" clear
        self.settings = Settings(a)
        self.factory = Settings(a)
        self.saved = Settings(a)
        self.flash_image = None              # last binary written by a flash
        self.mimic_current = None
        self.mimic_count = 0
        self.sessions = []
        self.events = []                     # heap of (time, seq, callback)
        self.seq = itertools.count()
        if a.files:
            for fn in sorted(os.listdir(a.files)):
                p = os.path.join(a.files, fn)
                if os.path.isfile(p):
                    with open(p, "rb") as f:
                        self.files[fn.upper()] = f.read()
        else:
            self.files.update(DEFAULT_FILES)
        if self.mimic:
            names = list(self.files)
            self.mimic_current = (a.mimic_file or "").upper() or (names[0] if names else None)

    # timed events -------------------------------------------------------------------------
    def at(self, delay, callback):
        heapq.heappush(self.events, (now() + delay, next(self.seq), callback))

    def run_due(self):
        t = now()
        while self.events and self.events[0][0] <= t:
            _, _, cb = heapq.heappop(self.events)
            cb()

    def new_session(self, link):
        s = Session(self, link)
        self.sessions.append(s)
        return s

    # memory -------------------------------------------------------------------------------
    def free(self):
        return max(0, self.capacity - sum(len(v) for v in self.files.values()))

    def code_digits(self, n):
        """A number as DirCmd/FreeCmd decode it: "#" + A..J (1..9, 0), or "," + the French
        table when the first language is French (DevInfo(9) = 3)."""
        if self.settings.lang1 == 3:
            return "," + "".join(FRENCH_DIGITS[int(d)] for d in str(n))
        return "#" + "".join(LETTER_DIGITS[int(d)] for d in str(n))

    def mode_code(self):
        if self.a.code is not None:
            return self.a.code
        pair = MODES[self.mode]
        if pair is None:
            return self.settings.code_table
        return pair[1 if self.a.variant25c else 0]

    def boot(self):
        return self.mode != "normal"


# --------------------------------------------------------------------------------------------
# One conversation with the PC (one per open of the pty, one per TCP connection)
# --------------------------------------------------------------------------------------------

class Session:
    TEXT, OPEN, AFTER_CLOSE = range(3)

    def __init__(self, device, link):
        self.dev = device
        self.link = link
        self.state = self.TEXT
        self.body = bytearray()
        self.raw = bytearray()
        self.port = None                 # link name from the last accepted "pc <port> on"
        self.transfer = None             # dict(name, data, kind) between begin/fm and end
        self.raw_mode = None             # binary input: "flash", "sound-headers" or "sound"
        self.raw_buf = bytearray()
        self.raw_last = 0.0
        self.flash_candidates = []
        self.vch = None                  # accepted VCH's file name, waiting for the flash
        self.text_buf = bytearray()
        self.generation = 0              # bumps on abort: drops pending timed output
        self.alive = True
        self.mimic_in = bytearray()
        self.mimic_last = 0.0

    def close(self):
        self.alive = False
        self.flush_text()
        if self.dev.mimic:
            self.mimic_finish()
        if self in self.dev.sessions:
            self.dev.sessions.remove(self)

    # output -------------------------------------------------------------------------------
    def send(self, data):
        if self.alive:
            self.dev.log("REPLY", bytes(data) if len(data) <= 200 else "%d bytes" % len(data))
            self.link.queue(data)

    def send_later(self, delay, data):
        gen = self.generation

        def cb():
            if self.alive and gen == self.generation:
                self.send(data)
        self.dev.at(delay, cb)

    def send_document(self, data, finish):
        """File content to the PC: line ends as CR LF (RedoLineFeeds drops a lone LF), NUL and
        chr(26) escaped as TextParser.Parse expects, in pieces that never cut a marker, then
        (for pr) the finished marker on its own after a pause.

        Over TCP (the internet route) the Network Adapter hands MB-Comm every byte as its own
        message, and Parse, which works on one chunk at a time, would show a marker as text;
        there the content goes out plain and the client's 5 s quiet timer ends the transfer."""
        text = re.sub(rb"\r\n|\r|\n", b"\r\n", bytes(data))
        markers = self.link.kind != "tcp"
        pieces, cur = [], bytearray()
        for b in text:
            if not markers:
                item = bytes([b])
            elif b == 0:
                item = PC_NUL
            elif b == 26:
                item = PC_SUB
            else:
                item = bytes([b])
            if len(cur) + len(item) > 256:
                pieces.append(bytes(cur))
                cur = bytearray()
            cur += item
        if cur:
            pieces.append(bytes(cur))
        delay = 0.0
        for p in pieces:
            self.send_later(delay, p)
            delay += 0.02
        if finish and markers:
            self.send_later(delay + 0.1, PC_FINISHED)

    # input --------------------------------------------------------------------------------
    def feed(self, data):
        if self.dev.mimic:
            self.mimic_feed(data)
            return
        i = 0
        while i < len(data):
            if self.raw_mode:
                i = self.raw_feed(data, i)
                continue
            self.byte(data[i])
            i += 1
        self.flush_text()

    def byte(self, b):
        c = bytes([b])
        if self.state == self.AFTER_CLOSE:
            self.state = self.TEXT
            if c == b"}":
                return
        if self.state == self.TEXT:
            if c == b"{":
                self.state = self.OPEN
                self.body = bytearray()
                self.raw = bytearray(c)
            else:
                self.text(c)
            return
        # OPEN: inside a command
        if c == b"{":
            if self.body:
                # a new "{" before "}": the pending text was not a command ("{a" is the
                # client's abort of a running output)
                if bytes(self.body).strip().lower() == b"a":
                    self.abort()
                else:
                    self.literal(bytes(self.raw))
                self.body = bytearray()
                self.raw = bytearray()
            self.raw += c
            return
        self.raw += c
        if c == b"}":
            self.state = self.AFTER_CLOSE
            raw = bytes(self.raw)
            body = bytes(self.body)
            self.body = bytearray()
            self.raw = bytearray()
            self.command(body, raw)
            return
        self.body += c
        if len(self.body) > 120:
            self.state = self.TEXT
            raw = bytes(self.raw)
            self.raw = bytearray()
            self.body = bytearray()
            self.literal(raw)

    def literal(self, raw):
        """Bytes that looked like the start of a command but are not one."""
        for b in raw:
            self.text(bytes([b]))

    def text(self, c):
        if self.transfer is not None:
            self.transfer["data"] += c
            return
        self.text_buf += c

    def flush_text(self):
        """Plain characters outside a transfer: typed text. Echoed back while the PC's port is
        switched on ("<port> on") or chat mode is on (not in "board" mode, where the client
        keeps the keystroke itself), and embossed while the embosser is on."""
        if not self.text_buf:
            return
        data = bytes(self.text_buf)
        self.text_buf = bytearray()
        self.dev.log("TEXT", data)
        port_on = self.port is not None and self.dev.routes.get(self.port, False)
        if port_on or (self.dev.chat and not self.dev.board) or self.any_port_on():
            self.send(data)
        if self.dev.embossing and not self.dev.boot():
            self.dev.log("EMBOSS-TEXT", data)

    def any_port_on(self):
        # Before "pc <port> on" names the link (the old handshake "cs on" ... "abc"), a port
        # switched on answers for it.
        return self.port is None and any(self.dev.routes.values())

    def abort(self):
        self.dev.log("ABORT")
        self.generation += 1

    # raw (binary) input -------------------------------------------------------------------
    def start_raw(self, mode):
        self.raw_mode = mode
        self.raw_buf = bytearray()
        self.raw_last = now()

    def raw_feed(self, data, i):
        take = len(data) - i
        if self.raw_mode == "sound-headers":
            take = min(take, 14 - len(self.raw_buf))
        elif self.raw_mode == "flash" and self.flash_candidates:
            take = min(take, max(s for s, _ in self.flash_candidates) - len(self.raw_buf))
        self.raw_buf += data[i:i + take]
        self.raw_last = now()
        i += take
        if self.raw_mode == "sound-headers" and len(self.raw_buf) >= 14:
            self.dev.log("FLASH", "sound headers", bytes(self.raw_buf))
            self.raw_mode = None
            self.erase_then(lambda: self.start_raw("sound"))
        elif self.raw_mode == "flash" and self.flash_candidates:
            top = max(s for s, _ in self.flash_candidates)
            if len(self.raw_buf) >= top:
                self.flash_finish()
        return i

    def check_quiet(self, gap):
        if self.raw_mode in ("flash", "sound") and self.raw_buf and now() - self.raw_last > gap:
            if self.raw_mode == "flash":
                self.flash_finish()
            else:
                self.sound_finish()

    def erase_then(self, after):
        """The erase after "flash": --erase-steps progress bytes (1) spread over --erase-time,
        then the "erased" byte (2). Each state byte goes out on its own after a pause, as the
        client keeps only the first byte of each read."""
        steps = self.dev.a.erase_steps
        step = self.dev.a.erase_time / (steps + 1)
        for k in range(steps):
            self.send_later(step * (k + 1), bytes([ST_BUSY]))
        gen = self.generation

        def done():
            if self.alive and gen == self.generation:
                self.dev.log("FLASH", "erased")
                self.send(bytes([ST_ERASED]))
                if after:
                    after()
        self.dev.at(step * (steps + 1), done)

    def cancelled(self):
        """A cancel on the PC sends "foff" (HandleFileSentOrCancelled) while the stand-in is
        still taking binary: a transfer that ends in it, and is not complete, is dropped
        without an answer."""
        m = re.search(rb"\{\{?foff\}\}?$", bytes(self.raw_buf[-10:]))
        if not m:
            return False
        self.dev.log("FLASH", "cancelled (foff) after %d bytes" % (len(self.raw_buf) - len(m.group(0))))
        self.raw_mode = None
        self.flash_candidates = []
        self.vch = None
        return True

    def flash_finish(self):
        data = bytes(self.raw_buf)
        total = sum(data) % 256
        ok = [(s, c) for s, c in self.flash_candidates if s == len(data) and c == total]
        if not ok and self.cancelled():
            return
        self.raw_mode = None
        self.flash_candidates = []
        if ok:
            self.dev.flash_image = data
            self.save_flash(data)
            if self.vch:
                self.dev.version = self.vch
            self.dev.log("FLASH", "written %d bytes, checksum %d" % (len(data), total))
            self.send_later(0.2, bytes([ST_OK]))
        else:
            self.dev.log("FLASH", "checksum error: %d bytes, sum %d" % (len(data), total))
            self.send_later(0.2, bytes([ST_REFUSED]))
        self.vch = None

    def sound_finish(self):
        if self.cancelled():
            return
        data = bytes(self.raw_buf)
        self.raw_mode = None
        self.dev.flash_image = data
        self.save_flash(data)
        self.dev.log("FLASH", "sound library written %d bytes" % len(data))
        self.send_later(0.1, bytes([ST_OK]))

    def save_flash(self, data):
        if self.dev.a.flash_out:
            tmp = self.dev.a.flash_out + ".tmp"
            try:
                with open(tmp, "wb") as f:
                    f.write(data)
                os.replace(tmp, self.dev.a.flash_out)
            except OSError as e:
                self.dev.log("FLASH", "cannot save %s: %s" % (self.dev.a.flash_out, e))

    # commands -----------------------------------------------------------------------------
    def command(self, body, raw):
        text = body.decode("latin-1")
        clean = re.sub(r"[\r\n]", "", text).strip()
        words = clean.split()
        kw = words[0].lower() if words else ""
        known = kw in KNOWN or re.fullmatch(r"flash\d*", kw)
        if self.transfer is not None and not known:
            self.literal(raw)                    # "{...}" in a file's text stays text
            return
        self.flush_text()
        self.dev.log("CMD", clean)
        if not known:
            return
        arg = clean[len(words[0]):].strip()
        low = clean.lower()
        d = self.dev

        if kw == "pc":
            self.cmd_pc(words)
        elif kw in PORT_NAMES:
            if len(words) > 1 and words[1].lower() in ("on", "off"):
                d.routes[kw] = words[1].lower() == "on"
        elif kw == "em" and len(words) > 1:
            d.embossing = words[1].lower() == "on"
        elif kw == "nw" and len(words) > 1:
            d.network = words[1].lower() == "on"
        elif kw == "ww" and len(words) > 1:
            d.word_wrap = words[1].lower() == "on"
        elif kw == "chat":
            d.chat = not d.chat
            d.board = False
        elif kw == "board":
            d.board = not d.board
            d.chat = d.board
        elif kw == "ver":
            self.cmd_ver()
        elif kw == "build":
            # Read by MnuMBConnect_Click: SendCommand stops waiting at a final "b", which is
            # cut off before IsNumeric.
            self.send(b"%db" % d.build)
        elif kw == "pcr":
            self.cmd_pcr()
        elif kw in ("reportc", "reports", "reportd"):
            self.cmd_report(kw)
        elif kw == "dir":
            self.cmd_dir()
        elif kw == "free":
            # FreeCmd: the figure is what follows the second space, digits coded as in dir.
            self.send(("FREE MEMORY %s\r\n" % d.code_digits(d.free())).encode("latin-1"))
        elif kw == "del":
            self.cmd_del(arg)
        elif kw == "undel":
            if d.deleted and d.deleted[0] not in d.files:
                d.files[d.deleted[0]] = d.deleted[1]
                d.log("UNDELETE", d.deleted[0])
                d.deleted = None
        elif kw == "rename":
            parts = arg.split()
            if len(parts) == 2 and parts[0].upper() in d.files and parts[1].upper() not in d.files:
                old, new = parts[0].upper(), parts[1].upper()
                d.files = collections.OrderedDict(
                    (new if k == old else k, v) for k, v in d.files.items())
                d.log("RENAME", old, new)
        elif kw == "pr":
            self.cmd_pr(arg)
        elif kw in ("emb", "memb"):
            for name in arg.split():
                data = d.files.get(name.upper())
                if data is not None:
                    d.log("EMBOSS", name.upper(), data)
        elif kw in ("begin", "append") or (kw == "fm" and low != "fm end"):
            self.cmd_begin(kw, arg)
        elif kw == "end" or low == "fm end":
            self.cmd_end()
        elif kw == "fe":
            d.forward = not d.forward
        elif low == "fwd off":
            d.forward = False
        elif kw == "fgr" and len(words) > 1 and words[1] in ("1", "2"):
            d.settings.grade1 = int(words[1]) - 1
        elif kw == "std":
            if low == "std ft":
                d.forward = False
            else:
                d.settings.copy_from(d.factory)
        elif kw == "save":
            d.saved.copy_from(d.settings)
        elif kw in ("lm", "rm", "tm", "ls") and len(words) > 1 and words[1].isdigit():
            attr = {"lm": "left", "rm": "right", "tm": "top", "ls": "line"}[kw]
            setattr(d.settings, attr, int(words[1]))
        elif kw in ("vch", "vch1"):
            self.cmd_vch(kw, text[text.lower().find(kw) + len(kw):].lstrip(" "))
        elif re.fullmatch(r"flash\d*", kw):
            self.cmd_flash(kw[5:])
        elif kw == "foff":
            self.raw_mode = None
            self.flash_candidates = []
            self.vch = None
            self.generation += 1
        elif kw == "mr":
            self.cmd_mr()
        elif kw == "a":
            self.abort()
        # every other known keyword (settings, translation switches, help ...) is taken
        # without an answer

    def cmd_pc(self, words):
        """pc <port> on: the reply is "{PC" + code + "}" (5 bytes; Send_PCON_Command wants at
        least 5 and reads the byte after "PC"). The code is the code table in normal mode
        (0 goes out as NUL, which the client turns into "?" = 63 and back into 0), or the
        boot-mode code (32..47)."""
        if len(words) >= 3 and words[2].lower() == "on":
            port = words[1].lower()
            if port in self.dev.links_accepted:
                self.port = port
                self.send(b"{PC" + bytes([self.dev.mode_code() & 0xFF]) + b"}")
        elif len(words) >= 3 and words[2].lower() == "off":
            pass
        # "pc off" (old family) and unknown ports: no answer

    def cmd_ver(self):
        d = self.dev
        if d.boot():
            # VerCmd for ProgramSoftware: fixed columns 0-6 version, 7-14 serial, 15 hardware
            # version letter, 16 language digit.
            reply = "%-7.7s%-8.8s%s%s" % (d.version, d.serial, d.hw, d.lang_digit)
        elif d.family == "new":
            # VerCmd, new firmware: no dot, so the main version is read from characters 1-2
            # (here 'V' + two digits); 12 characters or fewer, so the last one is the option
            # digit and the rest is VerStr. No line end: the option digit must be last.
            reply = "%s%d" % (d.version, d.option)
        else:
            # VerCmd, old firmware: the keyword OPTION (or STANDARD), then a line whose version
            # follows two more words, then the menu language on the next line.
            words = "OPTION 2" if d.option else "STANDARD"
            dotted = "%d.%s" % (int(d.version[1]), d.version[2:4])
            reply = "\r\nEMBOSSER %s SOFTWARE VERSION %s\r\nENGLISH\r\n" % (words, dotted)
        self.send(reply.encode("latin-1"))

    def cmd_pcr(self):
        """NVersionRout1: comma-separated numbers, fewer than 90 characters (the short form):
        code table, right, left, pitch/5, form, page, line, top, language, four routing
        triples (on, back, forward) for s1, s2, usb and the embosser, grade 1 + 1, language 1
        + 1, grade 2 + 1, language 2 + 1, forward-translation option (1/0)."""
        d, s = self.dev, self.dev.settings
        f = [s.code_table, s.right, s.left, s.pitch5, s.form, s.page, s.line, s.top, s.language]
        ports = ("s1", "s2", "usb") if d.family == "new" else ("cs", "ss", "usb")
        for i, p in enumerate(ports):
            f += [int(d.routes.get(p, False)), d.back[i], d.fwd[i]]
        f += [int(d.embossing), d.back[3], d.fwd[3]]
        f += [s.grade1 + 1, s.lang1 + 1, s.grade2 + 1, s.lang2 + 1, 1 if d.option else 0]
        self.send(",".join(str(x) for x in f).encode("latin-1"))

    def cmd_report(self, kw):
        """reportc ... (old firmware; RepAllCmd's text form): one setting a line. CODE must be
        the first line (the client looks for the first CR of the whole reply after it); the
        client skips the line after TOP unread, hence BOTTOM there."""
        d = self.dev
        s = {"reportc": d.settings, "reports": d.saved, "reportd": d.factory}[kw]
        tables = {0: "STANDARD ITALIAN", 1: "STANDARD NABCC", 2: "STANDARD UK",
                  3: "STANDARD FRENCH", 4: "STANDARD GERMAN"}
        grade = lambda g: "2" if g else "1"
        lang = {0: "AUSTRALIAN", 1: "ENGLISH", 2: "USA"}
        lines = ["CODE %s" % tables.get(s.code_table, "STANDARD NABCC"),
                 "RIGHT MARGIN %d" % s.right, "LEFT MARGIN %d" % s.left,
                 "CHAR PITCH %d.%d" % divmod(s.pitch5 * 5, 10),
                 "FORM LENGTH %d" % s.form, "PAGE LENGTH %d" % s.page,
                 "LINE SPACING %d" % s.line, "TOP MARGIN %d" % s.top, "BOTTOM MARGIN 1"]
        names = ("S1", "S2", "USB")
        for i, p in enumerate(("cs", "ss", "usb")):
            lines.append("ROUTING %s %s%s%s" % (names[i], "ON" if d.routes.get(p) else "OFF",
                                                " BACK" if d.back[i] else "",
                                                " FORWARD" if d.fwd[i] else ""))
        lines.append("ROUTING EMB %s" % ("ON" if d.embossing else "OFF"))
        lines += ["GRADE %s" % grade(s.grade1), "LANGUAGE %s" % lang.get(s.lang1, "ENGLISH"),
                  "GRADE %s" % grade(s.grade2), "LANGUAGE %s" % lang.get(s.lang2, "ENGLISH")]
        self.send(("\r\n".join(lines) + "\r\n").encode("latin-1"))

    def cmd_dir(self):
        """DirCmd: one file a line, "NAME", two spaces, the size coded ("#" + A..J), CR LF;
        then an empty line, so that the reply is never empty (MBDirView asks again, up to ten
        times, while it is). Two spaces keep the client's name cut whole: it shortens the name
        by one when "#" follows the first space directly."""
        d = self.dev
        out = "\r\n".join("%s  %s" % (n, d.code_digits(len(v))) for n, v in d.files.items())
        self.send(((out + "\r\n" if out else "") + "\r\n").encode("latin-1"))

    def cmd_del(self, arg):
        d = self.dev
        if arg.lower() == "all":
            if d.files:
                d.log("DELETE", "all: " + " ".join(d.files))
            d.files.clear()
            d.deleted = None
            return
        name = arg.upper()
        if name in d.files:
            d.deleted = (name, d.files.pop(name))
            d.log("DELETE", name)

    def cmd_pr(self, arg):
        """pr NAME: the file goes to the PC that asked (ReceiveFile and the display path collect
        it; ReceiveFile stops at the finished marker, the display after 5 s of quiet), and is
        embossed as well while the embosser is on."""
        d = self.dev
        name = arg.split()[0].upper() if arg.split() else ""
        data = d.files.get(name)
        if data is None:
            d.log("PRINT", name, "no such file")
            if self.link.kind != "tcp":
                self.send_later(0.1, PC_FINISHED)
            return
        if d.embossing:
            d.log("EMBOSS", name, data)
        self.send_document(data, finish=True)

    def cmd_begin(self, kw, arg):
        name = arg.split()[0].upper() if arg.split() else ""
        if not name:
            return
        data = bytearray(self.dev.files.get(name, b"")) if kw == "append" else bytearray()
        self.transfer = {"name": name, "data": data, "start": len(data), "kind": kw,
                         "forward": self.dev.forward or kw == "fm"}

    def cmd_end(self):
        t = self.transfer
        if t is None:
            return
        self.transfer = None
        data = bytes(t["data"])
        new = data[t["start"]:]
        # SendFileToTutor puts "0000000" before the text when forward translation is on.
        if t["forward"] and new.startswith(b"0000000"):
            data = data[:t["start"]] + new[7:]
        d = self.dev
        d.files[t["name"]] = data
        d.files.move_to_end(t["name"])
        d.log("STORE", t["name"], "%d bytes" % len(data), data if len(data) <= 200 else "")
        if len(data) > d.capacity:
            d.log("STORE", t["name"], "warning: larger than the memory")

    def cmd_vch(self, kw, arg):
        """VCH / VCH1 in boot mode: <file name (7)><serial or licence><hardware letter>
        [<language digit> on MB25C]. A software update (the device's own serial) is accepted
        with 4. Every other VCH, whatever version it names, is refused with 5: a model upgrade
        (a licence number in place of the serial, HandleModelUpdate) is never granted, as the
        stand-in is the licence authority and grants none."""
        d = self.dev
        head = arg.rstrip()
        lang = None
        if head[-1:].isdigit():
            lang, head = head[-1], head[:-1]
        hw, head = (head[-1], head[:-1]) if head else ("", "")
        if not (head.endswith(d.serial) and len(head) > len(d.serial)):
            d.log("VCH", "refused model upgrade: version %s licence %s hardware %s" % (head[:7], head[7:], hw))
            self.vch = None
            self.send_later(0.2, bytes([ST_REFUSED]))
        else:
            name = head[:-len(d.serial)]
            d.log("VCH", "accepted: file %s serial %s hardware %s%s" % (
                name, d.serial, hw, "" if lang is None else " language " + lang))
            self.vch = name
            if hw:
                d.hw = hw
            if lang is not None:
                d.lang_digit = lang
            self.send_later(0.2, bytes([ST_OK]))

    def cmd_flash(self, digits):
        """flash: erase (progress, then 2), or, in the sound modes, wait for the 14 header
        bytes first. flash<size><checksum>0 (HexToBin's flash_cmd, joined without separator):
        answer 3, take the binary, then 4 when the byte count and the byte sum mod 256 match
        one reading of the digits, else 5."""
        d = self.dev
        if not digits:
            if d.mode in SOUND_MODES:
                self.start_raw("sound-headers")
            else:
                self.erase_then(None)
            return
        cands = []
        if digits.endswith("0") and len(digits) >= 3:
            core = digits[:-1]
            for k in (1, 2, 3):
                size_s, sum_s = core[:-k], core[-k:]
                if not size_s or (len(sum_s) > 1 and sum_s[0] == "0") or size_s[0] == "0":
                    continue
                if int(sum_s) <= 255 and int(size_s) > 0:
                    cands.append((int(size_s), int(sum_s)))
        if not cands:
            d.log("FLASH", "bad flash command", digits)
            self.send_later(0.1, bytes([ST_REFUSED]))
            return
        d.log("FLASH", "expecting one of %s (size, checksum)" % cands)
        self.flash_candidates = cands
        self.send_later(0.1, bytes([ST_READY]))
        self.start_raw("flash")

    def cmd_mr(self):
        """mr (memory read in boot mode, ReceiveFile): the flash image, raw; the client stops
        after 2 s of quiet."""
        d = self.dev
        img = d.flash_image
        if img is None:
            head = ("%s %s %s" % (d.version, d.serial, d.hw)).encode("latin-1")
            img = head + b"\xff" * (256 - len(head))
        d.log("MR", "%d bytes" % len(img))
        for k in range(0, len(img), 512):
            self.send_later(0.02 * (k // 512), img[k:k + 512])

    # the Mimic ----------------------------------------------------------------------------
    def mimic_feed(self, data):
        """The Mimic takes what the PC sends (SendFileToTutor: the file, then the "{{board}}"
        trailer): Ctrl-C (3) is the client's probe and is ignored, wrapped commands are
        dropped, the text becomes a file once the line has been quiet for 2 s."""
        for b in data:
            if b == 3 and not self.mimic_in:
                self.dev.log("MIMIC", "probe")
                continue
            self.mimic_in.append(b)
        self.mimic_last = now()

    def mimic_check(self):
        if self.mimic_in and now() - self.mimic_last > 2.0:
            self.mimic_finish()

    def mimic_finish(self):
        if not self.mimic_in:
            return
        data = re.sub(rb"\{\{?[A-Za-z0-9 ]{1,20}\}\}?", b"", bytes(self.mimic_in))
        self.mimic_in = bytearray()
        d = self.dev
        d.mimic_count += 1
        name = "RECEIVED%d" % d.mimic_count
        d.files[name] = data
        d.mimic_current = name
        d.log("MIMIC-STORE", name, "%d bytes" % len(data), data if len(data) <= 200 else "")

    def mimic_send(self):
        d = self.dev
        name = d.mimic_current
        data = d.files.get(name) if name else None
        if data is None:
            d.log("MIMIC-SEND", "nothing to send")
            return
        d.log("MIMIC-SEND", name, "%d bytes" % len(data))
        self.send_document(data, finish=False)


# --------------------------------------------------------------------------------------------
# Main loop
# --------------------------------------------------------------------------------------------

def parse_args(argv):
    p = argparse.ArgumentParser(
        description="Stand-in for the braille embosser (or, with --mimic, the Mimic) on a "
                    "pseudo-terminal listed in Mono's registry; not the real device.")
    p.add_argument("--name",
                   help="registry value name under HKLM\\Hardware\\Devicemap\\Serialcomm "
                        "(default \\Device\\StandIn0, \\Device\\StandIn1 with --mimic; a "
                        "last part starting slab/sila/vcp makes PortSelect show the port as the "
                        "USB bridge, serial/com as a plain port)")
    p.add_argument("--mode", default="normal",
                   help="normal, test-sounds, test-software, program-software, program-sounds "
                        "or boot-loader (also the client's names: TestSounds, Bload, ...)")
    p.add_argument("--variant25c", action="store_true",
                   help="boot modes: send the code + 10 (42..45, 47), the client's MB25C variant")
    p.add_argument("--code", type=int, help="send this byte after PC instead (overrides --mode)")
    p.add_argument("--tcp", type=int, metavar="PORT",
                   help="also serve the protocol on 127.0.0.1:PORT (0: any free port)")
    p.add_argument("--no-pty", action="store_true", help="no pseudo-terminal (use with --tcp)")
    p.add_argument("--print-pty", action="store_true",
                   help="print the pty slave path as line 1 of stdout")
    p.add_argument("--ready-file", metavar="F",
                   help="write the pty slave path (line 1) and the TCP port (line 2) to F once ready")
    p.add_argument("--log", metavar="FILE", help="append received commands, text, embossed "
                   "output, stored files and flash events to FILE")
    p.add_argument("--mimic", action="store_true", help="act as the Mimic (second device)")
    p.add_argument("--mimic-file", help="the Mimic's file sent on SIGUSR1 (default: first file, "
                   "later the last one received)")
    p.add_argument("--files", metavar="DIR", help="preload device memory from the files in DIR")
    p.add_argument("--memory", type=int, default=262144, help="memory size in bytes")
    p.add_argument("--family", choices=("new", "old"), default="new",
                   help="new: pc s1/s2/usb, short ver, pcr (the client's default); old: "
                        "cs/ss handshake, long ver, reportc")
    p.add_argument("--link", help="port names answered by 'pc <port> on' "
                   "(default s1,s2,usb; cs,ss with --family old)")
    p.add_argument("--version", dest="version", default="V910205",
                   help="7-character version: V, major (2 digits, >= 90 asks build), 4 more")
    p.add_argument("--build", type=int, default=1234, help="firmware build number")
    p.add_argument("--serial", default="12345678", help="8-character serial number")
    p.add_argument("--hw-version", default="F",
                   help="hardware version letter (F: the upgrade dialog offers a model upgrade)")
    p.add_argument("--lang-digit", default="3", help="language digit in the boot-mode ver reply")
    p.add_argument("--option", type=int, default=1, choices=(0, 1, 2, 3),
                   help="model option digit (0 Writer, 1 Writer Plus, 2 Professional, 3 Learning)")
    p.add_argument("--code-table", type=int, default=1,
                   help="code table (1 NABCC: single braces; 0, 8-12, 19: double braces)")
    p.add_argument("--language", type=int, default=3, help="pcr language field (3: English USA)")
    p.add_argument("--lang1", type=int, default=1,
                   help="first language as stored (1 English; 3 French switches digit codes)")
    p.add_argument("--embossing", choices=("on", "off"), default="on", help="embosser at start")
    p.add_argument("--flash-out", metavar="FILE", help="save each flashed binary to FILE")
    p.add_argument("--erase-time", type=float, default=1.0,
                   help="seconds the erase after 'flash' takes")
    p.add_argument("--erase-steps", type=int, default=0,
                   help="progress bytes (1) sent during the erase (0: only the final 2)")
    p.add_argument("--quiet-gap", type=float, default=2.0,
                   help="seconds of quiet that end a binary transfer")
    p.add_argument("--registry", help="Mono machine registry folder (default $MONO_REGISTRY_PATH, "
                   "else /etc/mono/registry)")
    p.add_argument("--no-registry", action="store_true", help="do not write the registry value")
    p.add_argument("-v", "--verbose", action="store_true", help="trace to stderr")
    a = p.parse_args(argv)
    key = re.sub(r"[-_ ]", "", a.mode.lower())
    if key not in MODE_ALIASES:
        p.error("unknown --mode %s" % a.mode)
    a.mode = MODE_ALIASES[key]
    if a.link is None:
        a.link = NEW_FAMILY_LINKS if a.family == "new" else OLD_FAMILY_LINKS
    else:
        a.link = tuple(x.strip().lower() for x in a.link.split(",") if x.strip())
    if len(a.version) != 7:
        p.error("--version must have 7 characters")
    if a.name is None:
        a.name = "\\Device\\StandIn1" if a.mimic else "\\Device\\StandIn0"
    if a.no_pty and a.tcp is None:
        p.error("--no-pty needs --tcp")
    return a


class Stop(Exception):
    pass


def main(argv=None):
    a = parse_args(sys.argv[1:] if argv is None else argv)
    log = Log(a.log, a.verbose)
    dev = Device(a, log)
    reg = None
    pty = None
    listener = None
    tcp_links = {}
    flags = {"usr1": 0}

    def on_term(signum, frame):
        raise Stop()

    def on_usr1(signum, frame):
        flags["usr1"] += 1

    signal.signal(signal.SIGTERM, on_term)
    signal.signal(signal.SIGINT, on_term)
    signal.signal(signal.SIGHUP, on_term)
    signal.signal(signal.SIGUSR1, on_usr1)
    try:
        if not a.no_pty:
            pty = PtyLink(dev)
            if not a.no_registry:
                store = a.registry or os.environ.get("MONO_REGISTRY_PATH") or "/etc/mono/registry"
                reg = MonoRegistryValue(store, a.name, pty.path)
                try:
                    reg.write()
                except OSError as e:
                    sys.stderr.write("device: cannot list the port in %s: %s\n" % (store, e))
                    reg = None
        port = None
        if a.tcp is not None:
            listener = socket.socket(socket.AF_INET, socket.SOCK_STREAM)
            listener.setsockopt(socket.SOL_SOCKET, socket.SO_REUSEADDR, 1)
            listener.bind(("127.0.0.1", a.tcp))
            listener.listen(4)
            listener.setblocking(False)
            port = listener.getsockname()[1]
        log("START", "mimic" if a.mimic else "device", "mode " + a.mode,
            "pty " + (pty.path if pty else "-"), "tcp %s" % port)
        if a.print_pty:
            print(pty.path if pty else "", flush=True)
        if a.ready_file:
            tmp = a.ready_file + ".tmp"
            with open(tmp, "w") as f:
                f.write((pty.path if pty else "") + "\n" + ("%d\n" % port if port else ""))
            os.replace(tmp, a.ready_file)

        while True:
            if pty:
                pty.probe()
            rlist, wlist = [], []
            if pty and pty.open:
                rlist.append(pty.fd)
                if pty.wants_write():
                    wlist.append(pty.fd)
            if listener:
                rlist.append(listener)
            for s, link in tcp_links.items():
                rlist.append(s)
                if link.wants_write():
                    wlist.append(s)
            try:
                r, w, _ = select.select(rlist, wlist, [], 0.02)
            except InterruptedError:
                r, w = [], []
            if pty and pty.open and pty.fd in r:
                try:
                    data = os.read(pty.fd, 4096)
                except BlockingIOError:
                    data = None
                except OSError as e:
                    if e.errno != errno.EIO:
                        raise
                    pty.closed()
                    data = None
                if data and pty.session:
                    pty.session.feed(data)
            if listener and listener in r:
                try:
                    conn, addr = listener.accept()
                    conn.setblocking(False)
                    link = Link(dev, conn.fileno(), "tcp")
                    link.sock = conn
                    link.session = dev.new_session(link)
                    tcp_links[conn] = link
                    log("TCP", "connected %s:%d" % addr)
                except BlockingIOError:
                    pass
            for s in [s for s in list(tcp_links) if s in r]:
                link = tcp_links[s]
                try:
                    data = s.recv(4096)
                except BlockingIOError:
                    continue
                except OSError:
                    data = b""
                if not data:
                    log("TCP", "closed")
                    link.session.close()
                    link.open = False
                    del tcp_links[s]
                    s.close()
                else:
                    link.session.feed(data)
            dev.run_due()
            for sess in list(dev.sessions):
                if dev.mimic:
                    sess.mimic_check()
                else:
                    sess.check_quiet(a.quiet_gap)
            if flags["usr1"]:
                flags["usr1"] = 0
                if dev.mimic:
                    for sess in list(dev.sessions):
                        sess.mimic_send()
                    if not dev.sessions:
                        log("MIMIC-SEND", "no open port")
            if pty and pty.open and pty.wants_write():
                pty.flush()
            for s, link in tcp_links.items():
                if link.wants_write():
                    link.flush()
    except Stop:
        pass
    finally:
        for sess in list(dev.sessions):
            sess.close()
        if reg:
            try:
                reg.remove()
            except OSError:
                pass
        log("STOP")
    return 0


if __name__ == "__main__":
    sys.exit(main())
