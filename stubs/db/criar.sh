#!/bin/sh
# Builds the school databases (ident.db, misi.db, basico.db, profissional.db) into the folder DIR from the scripts
# beside this file: for each database, <db>.sql first, then every <db>.*.sql in name order, run with the sqlite3
# command-line program (Debian package sqlite3). A database file that already exists is left as it is.
# Usage: criar.sh DIR
set -e
export LC_ALL=C   # globs expand in byte order
if [ $# -ne 1 ]; then echo "usage: $0 DIR" >&2; exit 2; fi
dir=$1
here=$(cd "$(dirname "$0")" && pwd)
command -v sqlite3 >/dev/null 2>&1 || { echo "criar.sh: sqlite3 is missing (apt-get install sqlite3)" >&2; exit 1; }
mkdir -p "$dir"
for db in ident misi basico profissional; do
  out="$dir/$db.db"
  [ -e "$out" ] && continue
  tmp="$out.tmp.$$"
  rm -f "$tmp"
  for f in "$here/$db.sql" "$here/$db".*.sql; do
    [ -e "$f" ] || continue
    sqlite3 -bail "$tmp" < "$f" || { rm -f "$tmp"; echo "criar.sh: $f failed" >&2; exit 1; }
  done
  mv "$tmp" "$out"
done
