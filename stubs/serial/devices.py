#!/usr/bin/env python3
"""Stand-ins for the four serial devices that 003_JalraRia talks to (no such device is here).
Each runs on the far end of a socat pseudo-terminal pair (devices.sh makes the pairs) and speaks
the device's side of what the program's code shows:
  awp     DEV FILE  gaming machine (Seriale.ReadContatori, PORTLETT): answers "113~0008" with its
                    counters, read from FILE (CODE=, IN=, OUT= lines) at each request, as
                    "113~LLLL~dd.MM.yy~CODE~00~IN~OUT~HH.mm.ss" (LLLL = message length in hex, as in
                    the request and the "150~000c~113" acknowledgement, which it logs)
  creom   DEV FILE  coin counter (ClsCreom_XL4_protocol, PORTCONT): answers each command frame with
                    a reply frame (ACK, length, command, data, CRC16 high/low, ETX, as the class
                    packs and parses them), sent in two parts 0.3 s apart, as a reply that arrives
                    split across receive events; while counting it takes the coins queued in FILE, one
                    line each ("2.00", or "0.50 12" for twelve coins), and counts them
  scanner DEV FILE  QR scanner (PORTSCAN): sends each line queued in FILE as one code, then empties FILE
  printer DEV FILE  serial printer (clsPrint, PORTPRN): appends every byte it receives to FILE
Each logs what it does on stdout."""
import os, select, sys, time, tty


def log(*args):
    print(time.strftime('%H:%M:%S'), *args, flush=True)


def read(fd, timeout):
    """Bytes that arrive within timeout seconds (b'' if none)."""
    if select.select([fd], [], [], timeout)[0]:
        return os.read(fd, 4096)
    return b''


def take_lines(path):
    """The lines queued in path; the file is emptied."""
    try:
        with open(path, 'r+') as f:
            lines = [l.strip() for l in f.read().splitlines() if l.strip()]
            f.seek(0)
            f.truncate()
        return lines
    except FileNotFoundError:
        return []


def awp(fd, path):
    buf = b''
    while True:
        buf = (buf + read(fd, 1))[-64:]
        if b'113~0008' in buf:
            buf = b''
            with open(path) as f:
                c = dict(l.strip().split('=', 1) for l in f if '=' in l)
            body = '~%s~%s~00~%s~%s~%s' % (time.strftime('%d.%m.%y'), c['CODE'], c['IN'], c['OUT'], time.strftime('%H.%M.%S'))
            msg = '113~%04X%s' % (len('113~0000' + body), body)
            os.write(fd, msg.encode('ascii'))
            log('request, answered', msg)
        elif b'150~000c~113' in buf:
            buf = b''
            log('acknowledged')


def crc16(data):
    """CRC-16 with the reflected polynomial A001, starting at FFFF (the class's table)."""
    crc = 0xFFFF
    for b in data:
        crc ^= b
        for _ in range(8):
            crc = (crc >> 1) ^ 0xA001 if crc & 1 else crc >> 1
    return crc


def frame(cmd, data):
    body = bytes([6 + len(data), cmd]) + bytes(data)
    crc = crc16(body)
    return bytes([6]) + body + bytes([crc >> 8, crc & 255, 3])


def be(value, n):
    return [(value >> (8 * i)) & 255 for i in range(n - 1, -1, -1)]


CENTS = {5: 1, 10: 2, 20: 3, 50: 4, 100: 5, 200: 6}   # coin value -> BAG_ number
READY, COUNTING = 1, 3


def creom(fd, path):
    st = {'status': READY}
    counts = [0] * 8

    def count_queue():
        coins = []
        for line in take_lines(path):
            value, _, n = line.partition(' ')
            coins += [value] * (int(n) if n.isdigit() else 1)
        for value in coins:
            try:
                bag = CENTS.get(round(float(value) * 100))
            except ValueError:
                bag = None
            if bag is None:
                log('coin refused', value)
                continue
            counts[bag] += 1
        if coins:
            log('counted, totals 0.05 to 2.00:', counts[1:7])

    def answer(cmd, data):
        ack = 0
        if cmd == 10:
            return [st['status'], 0, 0, 0]
        if cmd == 11:
            if st['status'] != READY:
                return [1]
            st['status'] = COUNTING
        elif cmd == 13:
            if st['status'] != COUNTING:
                return [1]
            st['status'] = READY
        elif cmd == 15:
            counts[:] = [0] * 8
            st['status'] = READY
        elif cmd == 17:
            now = time.localtime()
            date = [now.tm_mday, now.tm_mon] + be(now.tm_year, 2) + [now.tm_hour, now.tm_min]
            totals = [v if data[0] in (0, i) else 0 for i, v in enumerate(counts)]
            return [ack] + sum((be(v, 4) for v in totals[1:8]), []) + date
        elif cmd == 53:
            log('print:', ', '.join('%s x %d' % (v / 100, counts[b]) for v, b in CENTS.items()))
        elif cmd == 96:
            log('bag', data[0], 'holds', data[1] * 256 + data[2], 'coins')
        else:
            return None
        return [ack]

    buf = b''
    while True:
        got = read(fd, 0.2)
        if not got and buf:
            log('incomplete frame dropped', buf.hex())
            buf = b''
        buf += got
        while buf:
            if buf[0] != 2:
                buf = buf[1:]
                continue
            if len(buf) < 2 or len(buf) < buf[1]:
                break
            pkt, buf = buf[:buf[1]], buf[buf[1]:]
            n = len(pkt)
            if n < 6 or pkt[-1] != 3 or crc16(pkt[1:n - 3]) != pkt[n - 3] << 8 | pkt[n - 2]:
                log('bad frame ignored', pkt.hex())
                continue
            data = answer(pkt[2], pkt[3:n - 3])
            log('command', pkt[2], pkt[3:n - 3].hex(), '->', data)
            if data is not None:
                reply = frame(pkt[2], data)
                os.write(fd, reply[:3])
                time.sleep(0.3)
                os.write(fd, reply[3:])
        if st['status'] == COUNTING:
            count_queue()


def scanner(fd, path):
    while True:
        read(fd, 0.2)
        for code in take_lines(path):
            os.write(fd, code.encode('latin-1'))
            log('sent', code)
            time.sleep(1)


def printer(fd, path):
    while True:
        got = read(fd, 1)
        if got:
            with open(path, 'ab') as f:
                f.write(got)
            log('received', len(got), 'bytes')


if __name__ == '__main__':
    device, dev, path = sys.argv[1:4]
    fd = os.open(dev, os.O_RDWR | os.O_NOCTTY)
    tty.setraw(fd)
    log(device, 'on', dev, 'file', path)
    {'awp': awp, 'creom': creom, 'scanner': scanner, 'printer': printer}[device](fd, path)
