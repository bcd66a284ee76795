#!/usr/bin/env python3
"""Stand-in for the update server updates.vendor.example, which can't be had here.

The programs reach it as their HTTP proxy (http_proxy, set in stubs/env.sh): a request to a proxy
names the whole URL, and this serves the URL's path from a folder, whatever its host. So
http://updates.vendor.example/~appdev/updates/apr_en.info is FOLDER/~appdev/updates/apr_en.info.

Usage: server.py PORT FOLDER
"""
import functools
import http.server
import sys
import urllib.parse


class Handler(http.server.SimpleHTTPRequestHandler):
    def translate_path(self, path):
        return super().translate_path(urllib.parse.urlsplit(path).path)


if __name__ == "__main__":
    port, folder = int(sys.argv[1]), sys.argv[2]
    handler = functools.partial(Handler, directory=folder)
    http.server.ThreadingHTTPServer(("127.0.0.1", port), handler).serve_forever()
