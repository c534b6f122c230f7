# The FTP server of HiFtpClient's test: pyftpdlib on 127.0.0.1, one user, one folder.
# Usage: ftpserver.py PORT FOLDER USER PASSWORD
# Sessions start in binary mode: .NET Framework's FtpWebRequest sends TYPE I before SIZE,
# Mono's sends no TYPE for SIZE, and pyftpdlib refuses SIZE in ASCII mode.
import sys
from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import FTPServer

class BinaryFTPHandler(FTPHandler):
    def __init__(self, *args, **kwargs):
        super().__init__(*args, **kwargs)
        self._current_type = 'i'

port, folder, user, password = sys.argv[1:5]
authorizer = DummyAuthorizer()
authorizer.add_user(user, password, folder, perm='elradfmwMT')
BinaryFTPHandler.authorizer = authorizer
FTPServer(('127.0.0.1', int(port)), BinaryFTPHandler).serve_forever()
