#!/usr/bin/env python3
"""Stand-in for the OCR download server that PenRecognize's OCR_Downloader fetches resource files
from (http://<OCRDownloadHost>/download/ios/hwr/<NN_ll_CC>/<file>). It serves the files under a
folder, on 127.0.0.1 only, through Python's own http.server.

    serve.py FOLDER [PORT]    (PORT 0 or none: a free port; the port is printed on the first line)
"""
import functools
import http.server
import sys

folder = sys.argv[1]
port = int(sys.argv[2]) if len(sys.argv) > 2 else 0
handler = functools.partial(http.server.SimpleHTTPRequestHandler, directory=folder)
server = http.server.ThreadingHTTPServer(("127.0.0.1", port), handler)
print(server.server_address[1], flush=True)
server.serve_forever()
