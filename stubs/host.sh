#!/usr/bin/env bash
# Stand-in host for the module: the DNN database on MariaDB and the DNN web site (stubs/site)
# served by nginx + fastcgi-mono-server4, all on 127.0.0.1.
#   bash stubs/host.sh start   build, deploy the module, start MariaDB and the site, print the URL
#   bash stubs/host.sh stop    end what start started
#   bash stubs/host.sh db      start MariaDB (if it is not running) and load stubs/db afresh
#   bash stubs/host.sh test    db, site, then the tests
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
top=$(dirname "$here")
site=$here/site
run=${PS_RUN_DIR:-/tmp/psSlideRotator}
sock=$run/mysql.sock
mkdir -p "$run"

sql() { mariadb --socket="$sock" -uroot "$@"; }

db() {
  if ! mariadb-admin --socket="$sock" -uroot ping >/dev/null 2>&1; then
    [ -d "$run/mysql" ] || mariadb-install-db --datadir="$run/mysql" --user=root >"$run/mysql-install.log" 2>&1
    mariadbd --datadir="$run/mysql" --socket="$sock" --port=3307 --bind-address=127.0.0.1 --user=root \
      --pid-file="$run/mysql.pid" >"$run/mysql.log" 2>&1 &
    for _ in $(seq 60); do mariadb-admin --socket="$sock" -uroot ping >/dev/null 2>&1 && break; sleep 0.5; done
  fi
  sql -e "DROP DATABASE IF EXISTS dnn"
  sql <"$here/db/schema.sql"
  sql <"$here/db/seed.sql"
  sql -e "CREATE USER IF NOT EXISTS 'dnn'@'127.0.0.1' IDENTIFIED BY 'dnn'; GRANT ALL ON dnn.* TO 'dnn'@'127.0.0.1';"
  # Register the images under Portals/0 as portal files (folder path, file name), in name order.
  mkdir -p "$site/Portals/0"
  (cd "$site/Portals/0" && find . -type f ! -name '.*' | sed 's|^\./||' | sort |
    awk '{ d = $0; sub(/[^\/]*$/, "", d); n = substr($0, length(d) + 1); print d "\t" n }') >"$run/files.tsv"
  sql --local-infile=1 dnn -e "
    CREATE TEMPORARY TABLE portal_files (FolderPath varchar(300), FileName varchar(246));
    LOAD DATA LOCAL INFILE '$run/files.tsv' INTO TABLE portal_files;
    INSERT IGNORE INTO dnn_Folders (PortalID, FolderPath) SELECT DISTINCT 0, FolderPath FROM portal_files;
    INSERT INTO dnn_Files (PortalId, FileName, FolderID)
      SELECT 0, p.FileName, f.FolderID FROM portal_files p JOIN dnn_Folders f ON f.PortalID = 0 AND f.FolderPath = p.FolderPath
      ORDER BY p.FolderPath, p.FileName;"
}

build() {
  dotnet build "$top/psSlideRotator.sln" -nologo -v q -clp:ErrorsOnly
}

deploy() {
  local module=$site/DesktopModules/psSlideRotator
  mkdir -p "$site/bin" "$module" "$site/Resources/Shared/Scripts/jquery"
  cp "$top"/src/bin/Debug/net48/*.dll "$site/bin/"
  (cd "$top/src" && find . -path ./bin -prune -o -path ./obj -prune -o -type f ! -name '*.vb' ! -name '*.vbproj' -print |
    while read -r f; do mkdir -p "$module/$(dirname "$f")"; cp "$f" "$module/$f"; done)
  # Third-party scripts from npm, under the names the module registers.
  if [ ! -d "$run/npm/node_modules/jquery.easing" ]; then
    mkdir -p "$run/npm"
    npm install --prefix "$run/npm" --no-save --silent jquery@1 jquery-cycle flexslider@2 jquery.easing >/dev/null
  fi
  local nm=$run/npm/node_modules
  cp "$nm/jquery/dist/jquery.min.js" "$site/Resources/Shared/Scripts/jquery/jquery.min.js"
  mkdir -p "$module/scripts"
  cp "$nm/jquery/dist/jquery.min.js" "$module/scripts/jquery.min.js"
  cp "$nm/jquery-cycle/index.js" "$module/scripts/jquery.cycle.all.min.js"
  cp "$nm/jquery.easing/jquery.easing.min.js" "$module/scripts/jquery.easing.1.3.js"
  cp "$here/jquery.maximage/jquery.maximage.min.js" "$module/scripts/jquery.maximage.min.js"
  cp "$nm/flexslider/jquery.flexslider-min.js" "$module/templates/flexslider/"
  cp "$nm/jquery-cycle/index.js" "$module/templates/fullscreen/jquery.cycle.all.min.js"
}

web() {
  stop_web
  MONO_IOMAP=all fastcgi-mono-server4 /applications=/:"$site" /socket=tcp:127.0.0.1:9000 >"$run/mono.log" 2>&1 &
  echo $! >"$run/mono.pid"
  sed -e "s|@RUN@|$run|g" -e "s|@SITE@|$site|g" "$here/nginx.conf" >"$run/nginx.conf"
  nginx -c "$run/nginx.conf"
  for _ in $(seq 120); do
    curl -sf -o /dev/null "http://127.0.0.1:8080/Default.aspx?tabid=1" && return 0
    sleep 1
  done
  echo "the site did not answer; see $run/mono.log" >&2
  return 1
}

stop_web() {
  [ -f "$run/nginx.pid" ] && kill "$(cat "$run/nginx.pid")" 2>/dev/null || true
  [ -f "$run/mono.pid" ] && kill "$(cat "$run/mono.pid")" 2>/dev/null || true
  rm -f "$run/nginx.pid" "$run/mono.pid"
}

stop() {
  stop_web
  [ -f "$run/mysql.pid" ] && kill "$(cat "$run/mysql.pid")" 2>/dev/null || true
}

case "${1:-}" in
  start) build; deploy; db; web; echo "http://127.0.0.1:8080/Default.aspx?tabid=1" ;;
  stop) stop ;;
  db) db ;;
  test) trap stop EXIT; build; deploy; db; web; dotnet test "$top/tests" -nologo --no-build ;;
  *) echo "usage: $0 start|stop|db|test" >&2; exit 2 ;;
esac
