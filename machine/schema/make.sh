#!/usr/bin/env bash
# Rebuilds the sample databases of the machine folder from the schema scripts beside this file.
# A script <dir>/<name>.sql makes machine/<dir>/<name>.mdb; "-- target: <path>" lines in a script name
# the database files it makes instead (paths relative to machine/). links.txt lists "<link> <target>"
# pairs for names that the code spells in another case.
# Column types as the Jet stand-in (stubs/JetOleDb) reads them: AutoNumber = INTEGER PRIMARY KEY AUTOINCREMENT,
# Long = INT, Integer = SMALLINT, Double = DOUBLE, Single = REAL, Yes/No = BIT holding -1/0, Date = DATETIME
# holding 'yyyy-MM-dd HH:mm:ss', Text(n) = TEXT(n) COLLATE NOCASE (Jet compares text without case), Memo = MEMO.
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
machine="$(dirname "$here")"
python3 - "$here" "$machine" <<'PY'
import os, re, sqlite3, sys
schema, machine = sys.argv[1], sys.argv[2]
for root, _, files in os.walk(schema):
    for f in sorted(files):
        if not f.endswith('.sql'):
            continue
        src = os.path.join(root, f)
        sql = open(src, encoding='utf-8').read()
        targets = re.findall(r'^--\s*target:\s*(\S.*?)\s*$', sql, re.M)
        if not targets:
            targets = [os.path.relpath(src, schema)[:-4] + '.mdb']
        for t in targets:
            path = os.path.join(machine, t)
            os.makedirs(os.path.dirname(path), exist_ok=True)
            if os.path.lexists(path):
                os.remove(path)
            con = sqlite3.connect(path)
            con.executescript(sql)
            con.execute('PRAGMA user_version = 1')
            con.commit()
            con.close()
            print('made', t)
links = os.path.join(schema, 'links.txt')
if os.path.exists(links):
    for line in open(links, encoding='utf-8'):
        line = line.strip()
        if not line or line.startswith('#'):
            continue
        link, target = line.split(None, 1)
        path = os.path.join(machine, link)
        if os.path.lexists(path):
            os.remove(path)
        os.makedirs(os.path.dirname(path), exist_ok=True)
        os.symlink(target, path)
        print('link', link, '->', target)
PY
