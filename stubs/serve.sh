#!/bin/sh
# Stand-in for the news server: serves stubs/newsserver on 127.0.0.1:8931, where the sample feed's
# URLs point. The agent's PushUrl is then http://127.0.0.1:8931/rss.asp (the query is ignored).
exec python3 -m http.server 8931 --bind 127.0.0.1 --directory "$(dirname "$0")/newsserver"
