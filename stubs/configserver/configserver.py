#!/usr/bin/env python3
"""Stand-in for the config server that MB-Comm asks for the Network Adapter's server
(NetworkAdapterServerData: a GET of a fixed http URL ending in serverInfo.json, answered with
JSON holding "server_address" and "mbcomm_port").

It listens on 127.0.0.1 and is meant to be used as MB-Comm's HTTP proxy:

    python3 stubs/configserver/configserver.py --port 18080 --mbcomm-port 19440 &
    http_proxy=http://127.0.0.1:18080 mono MBComm.exe

Mono's WebClient then sends the request here, with the absolute URL in the request line, and
nothing goes to the address named in the program. The GET for the serverInfo.json path (the
path of the program's URL; any host, absolute or plain path) is answered with
{"server_address": ADDRESS, "mbcomm_port": "PORT"}; everything else gets 404.
"""
import argparse
import json
import sys
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import urlsplit

INFO_PATH = "/MB_Tutor_test/MB-Comm/serverInfo.json"


def make_handler(info_path, body, quiet):
    class Handler(BaseHTTPRequestHandler):
        server_version = "configserver"

        def _reply(self, code, data=b"", ctype="text/plain; charset=utf-8"):
            self.send_response(code)
            self.send_header("Content-Type", ctype)
            self.send_header("Content-Length", str(len(data)))
            self.send_header("Connection", "close")
            self.end_headers()
            if self.command != "HEAD":
                self.wfile.write(data)

        def do_GET(self):
            # Through a proxy the request line carries "http://host/path"; directly, "/path".
            if urlsplit(self.path).path == info_path:
                self._reply(200, body, "application/json; charset=utf-8")
            else:
                self._reply(404, b"not found\n")

        do_HEAD = do_GET

        def _not_found(self):
            self._reply(404, b"not found\n")

        do_POST = do_PUT = do_DELETE = do_CONNECT = _not_found

        def log_message(self, fmt, *args):
            if not quiet:
                sys.stderr.write("configserver: %s\n" % (fmt % args))

    return Handler


def main():
    ap = argparse.ArgumentParser(description=__doc__.split("\n\n")[0])
    ap.add_argument("--port", type=int, default=18080,
                    help="port to listen on at 127.0.0.1 (default 18080, 0 = any free one)")
    ap.add_argument("--server-address", default="127.0.0.1",
                    help="server_address to hand out (default 127.0.0.1)")
    ap.add_argument("--mbcomm-port", default="1944",
                    help="mbcomm_port to hand out: the device stand-in's TCP port (default 1944)")
    ap.add_argument("--path", default=INFO_PATH,
                    help="URL path that is answered (default %s)" % INFO_PATH)
    ap.add_argument("--quiet", action="store_true", help="do not log requests")
    args = ap.parse_args()

    body = json.dumps({"server_address": args.server_address,
                       "mbcomm_port": str(args.mbcomm_port)}).encode()
    httpd = ThreadingHTTPServer(("127.0.0.1", args.port),
                                make_handler(args.path, body, args.quiet))
    httpd.daemon_threads = True
    print("configserver: listening on 127.0.0.1:%d" % httpd.server_address[1],
          file=sys.stderr, flush=True)
    try:
        httpd.serve_forever()
    except KeyboardInterrupt:
        pass
    finally:
        httpd.server_close()


if __name__ == "__main__":
    main()
