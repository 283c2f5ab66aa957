#!/usr/bin/env python3
"""Stand-in for the measuring devices that 009_WindowsApplication1 sets up over a serial port.

Opens a pseudo-terminal, links it as /dev/ttyS<port> (the program's COM<port> under Mono), and
answers the program's ASCII protocol as a loop of devices would:

  PC -> device   *<id>00<cmd>            read a parameter or take a measurement (id 99: all devices)
                 *<id>00EW*<id>00<cmd>=<value>   write a parameter (EZ for MD)
                 *99<n>ID                set the device ID to n + 1
  device -> PC   *00<id><cmd>=<value>    parameter reply;  *00<id><value>   measurement reply

A command that no device takes goes round the loop and comes back as it was sent; a command to
all devices is answered by each and then comes back last. Measurements (P1, P3, Q1, Q3, TT, RH)
change with time and follow the unit and resolution settings; IQA/IQB/IQD list the parameters
when the device has IQ support (--iq); IF<n> returns the IF diagnostic report. The devices
listen only at their own baud rate (BR), as the pseudo-terminal's setting shows.

Creating the link in /dev needs root. Mono opens the pseudo-terminal only with libptyserial.so
preloaded (see ptyserial.c). Prints "ready <link>" once it is listening.
"""
import argparse
import math
import os
import pty
import random
import select
import signal
import sys
import termios
import time
import tty

SPEEDS = {getattr(termios, "B%d" % b): b for b in (300, 600, 1200, 2400, 4800, 9600, 19200, 38400, 57600, 115200)}

# name: (value, check) with check (low, high) for whole numbers, "f" for a number, "s" for text
# of up to 8 characters, "r" for read-only.
PARAMETERS = {
    "BL": ("0", (0, 1)), "BR": ("9600", (300, 115200)), "DO": ("0", (0, 1)), "FM": ("0", (0, 1)),
    "ID": ("01", (1, 98)), "MD": ("0", (0, 3)), "MN": ("SMT-100A", "r"), "OI": ("0", (0, 1)),
    "PI": ("200", (1, 10000)), "PO": ("0", (0, 2)), "PR": ("4", (0, 8)), "SN": ("104523", "r"),
    "SU": ("0", (0, 1)), "TI": ("200", (1, 10000)), "TR": ("2", (0, 8)), "TS": ("0", (0, 1)),
    "TU": ("0", (0, 1)), "UM": ("user", "s"), "UN": ("1", (0, 8)), "US": ("1.0", "f"),
    "VR": ("2.10", "r"), "XM": ("0", (0, 1)), "ZI": ("0.0", "f"),
    "C1": ("-18459.12", "f"), "C2": ("-350.1247", "f"), "C3": ("120170.5", "f"), "D1": ("0.039614", "f"),
    "D2": ("0.0", "f"), "T1": ("28.93712", "f"), "T2": ("0.7340152", "f"), "T3": ("54.72106", "f"),
    "T4": ("129.6318", "f"), "T5": ("0.0", "f"), "U0": ("5.786512", "f"), "Y1": ("-3894.417", "f"),
    "Y2": ("-10752.33", "f"), "Y3": ("0.0", "f"), "PA": ("0.0", "f"), "PM": ("1.0", "f"), "TC": ("0.6024117", "f"),
    "FR": ("3120", "r"), "FS": ("1", "r"),
}
DESCRIPTIONS = {"BR": "Baud rate", "ID": "Device ID", "MD": "Measurement output mode", "UN": "Pressure unit",
                "PI": "Pressure integration time (ms)", "TI": "Temperature integration time (ms)",
                "SN": "Serial number", "MN": "Model number", "VR": "Firmware version"}
UNITS = {"1": (1.0, "psi"), "2": (68.94757, "hPa"), "3": (0.06894757, "bar"), "4": (6.894757, "kPa"),
         "5": (0.006894757, "MPa"), "6": (2.036021, "inHg"), "7": (51.71493, "mmHg"), "8": (0.7030696, "mH2O")}


class Device:
    def __init__(self, device_id, iq, baud):
        self.values = {name: value for name, (value, _) in PARAMETERS.items()}
        self.values["ID"], self.values["BR"] = device_id, str(baud)
        if iq:
            self.values["VR"], self.values["MN"] = "1.30", "745-IQ"
        self.iq = iq

    @property
    def id(self):
        return self.values["ID"]

    def write(self, name, value):
        """Stores a value the parameter accepts; the reply then shows the value kept."""
        check = PARAMETERS[name][1]
        try:
            if isinstance(check, tuple) and check[0] <= int(value) <= check[1]:
                value = "%02d" % int(value) if name == "ID" else str(int(value))
            elif check == "f":
                float(value)
            elif not (check == "s" and 0 < len(value) <= 8):
                return
        except ValueError:
            return
        self.values[name] = value

    def measure(self, kind):
        t = time.time()
        psi = 14.6959 + 0.05 * math.sin(2 * math.pi * t / 60) + random.uniform(-0.002, 0.002)
        temp_c = 24.5 + 0.4 * math.sin(2 * math.pi * t / 300) + random.uniform(-0.01, 0.01)
        v = self.values
        if kind in ("P1", "P3"):
            time.sleep(min(int(v["PI"]), 2000) / 1000.0)
        elif kind in ("Q1", "Q3"):
            time.sleep(min(int(v["TI"]), 2000) / 1000.0)
        if kind == "P3":
            factor, label = UNITS.get(v["UN"], (float(v["US"]), v["UM"]))
            text = "%.*f" % (int(v["PR"]), psi * factor * float(v["PM"]) + float(v["PA"]) - float(v["ZI"]))
            return text + " " + label if v["SU"] == "1" else text
        if kind == "Q3":
            text = "%.*f" % (int(v["TR"]), temp_c * 1.8 + 32 if v["TU"] == "1" else temp_c)
            return text + (" F" if v["TU"] == "1" else " C") if v["SU"] == "1" else text
        if kind == "P1":
            return "%.6f" % (28.5 - (psi - 14.7) * 0.1)
        if kind == "Q1":
            return "%.6f" % (5.8 + (temp_c - 25) * 0.002)
        if kind == "TT":
            return "%.2f" % (22.0 + 0.3 * math.sin(2 * math.pi * t / 120))
        return "%.1f" % (45.0 + 2.0 * math.sin(2 * math.pi * t / 200))   # RH

    def iq_lines(self, kind):
        groups = [("All parameters", ",".join("BR1" if n == "BR" else n for n in self.values)),
                  ("Device information", "MN,SN,VR")]
        if kind == "IQB":
            return ["{%s}:%s" % group for group in groups]
        lines = []
        for name, value in self.values.items():
            iq_name = "BR1" if name == "BR" else name
            if kind == "IQD":
                lines.append("*%s:%s" % (iq_name, value))
            else:
                check = PARAMETERS[name][1]
                limits = ("%d - %d" % check if isinstance(check, tuple) else
                          {"f": "Floating-point", "s": "1 - 8 characters", "r": "Read-only"}[check])
                lines.append("*%s:%s{%s}{%s}" % (iq_name, value, DESCRIPTIONS.get(name, name), limits))
        return lines

    def answer(self, line):
        """Returns (reply lines, whether the command goes on round the loop)."""
        me = "*00" + self.id
        if line.startswith("*99") and line.endswith("ID") and len(line) == 7 and line[3:5].isdigit():
            self.values["ID"] = "%02d" % (int(line[3:5]) + 1)
            return ["*00%sID=%s" % (self.id, self.id)], True
        dest, src, body = line[1:3], line[3:5], line[5:]
        if src != "00" or dest not in (self.id, "99"):
            return [], True
        broadcast = dest == "99"
        if body[:2] in ("EW", "EZ") and body[2:].startswith("*" + dest + "00") and "=" in body:
            name, value = body[7:].split("=", 1)
            if name not in PARAMETERS:
                return [], True
            self.write(name, value)
            return [me + "%s=%s" % (name, self.values[name])], broadcast
        if body.startswith("BR=") and broadcast:
            # Each device takes the new rate as the command passes; none answers it.
            if self.values["BL"] == "0":
                self.write("BR", body[3:])
            return [], True
        if body in PARAMETERS:
            return [me + "%s=%s" % (body, self.values[body])], broadcast
        if body in ("P1", "P3", "Q1", "Q3", "TT", "RH") and not broadcast:
            return [me + self.measure(body)], False
        if body in ("IQA", "IQB", "IQD") and self.iq and not broadcast:
            return self.iq_lines(body) + ["*END"], False
        if body.startswith("IF") and body[2:].isdigit() and not broadcast:
            items = ["IF%d=%s %s" % (i + 1, name, self.values[name]) for i, name in enumerate(("SN", "VR", "BR", "ID", "UN", "PI", "TI"))]
            return ["", "*%s00" % self.id + "*00".join(items)], False
        return [], True


def main():
    parser = argparse.ArgumentParser(description=__doc__.split("\n")[0])
    parser.add_argument("--port", type=int, default=45, help="n of COMn; the link is /dev/ttyS<n> (default 45)")
    parser.add_argument("--ids", default="01", help="IDs of the devices in the loop, e.g. 01,02 (default 01)")
    parser.add_argument("--iq", action="store_true", help="devices with IQ support (type 745)")
    parser.add_argument("--baud", type=int, default=9600, choices=sorted(SPEEDS.values()), help="their baud rate (default 9600)")
    parser.add_argument("-v", "--verbose", action="store_true", help="show the traffic on stderr")
    args = parser.parse_args()

    devices = [Device(i, args.iq, args.baud) for i in args.ids.split(",")]
    master, slave = pty.openpty()
    tty.setraw(slave)
    link = "/dev/ttyS%d" % args.port
    if os.path.lexists(link):
        if not os.path.islink(link):
            sys.exit("%s exists and is not a link" % link)
        os.unlink(link)
    os.symlink(os.ttyname(slave), link)

    def stop(*_):
        if os.path.islink(link) and os.readlink(link) == os.ttyname(slave):
            os.unlink(link)
        sys.exit(0)
    signal.signal(signal.SIGTERM, stop)
    signal.signal(signal.SIGINT, stop)
    print("ready", link, flush=True)

    pending = b""
    while True:
        if not select.select([master], [], [], 1.0)[0]:
            continue
        try:
            pending += os.read(master, 4096)
        except OSError:
            time.sleep(0.1)
            continue
        while b"\n" in pending:
            raw, pending = pending.split(b"\n", 1)
            line = raw.decode("latin-1").strip("\r")
            # A device hears the PC only at its own rate; at another rate the loop carries nothing back.
            speed = str(SPEEDS.get(termios.tcgetattr(slave)[4]))
            replies, passed_on = [], True
            for device in devices:
                if speed != device.values["BR"]:
                    replies, passed_on = [], False
                if not passed_on:
                    break
                device_replies, passed_on = device.answer(line)
                replies += device_replies
            if passed_on:
                replies.append(line)
            if args.verbose:
                print("<", line, ">", replies, file=sys.stderr, flush=True)
            os.write(master, "".join(r + "\r\n" for r in replies).encode("latin-1"))


if __name__ == "__main__":
    main()
