#!/bin/sh
# Sustituto del servidor de parches del juego: sirve stubs/server por HTTP en 127.0.0.1
# (listados de carpetas con enlaces <a href="x.zip">, GET y HEAD) con http.server de Python.
# Uso: stubs/serve.sh <puerto>
exec python3 -m http.server --bind 127.0.0.1 --directory "$(dirname "$0")/server" "${1:-8080}"
