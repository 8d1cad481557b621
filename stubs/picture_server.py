# Stand-in for the picture server: serves the picture of the day from a file.
import sys
from http.server import HTTPServer, SimpleHTTPRequestHandler


class Handler(SimpleHTTPRequestHandler):
    def translate_path(self, path):
        return sys.argv[2] if path.endswith("/PictureOfTheDay/") else ""


server = HTTPServer(("127.0.0.1", int(sys.argv[1])), Handler)
print(server.server_port, flush=True)
server.serve_forever()
