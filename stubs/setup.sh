#!/usr/bin/env bash
# Sets up the stand-ins in stubs/ (run as root): builds libuser32.so and liburlmon.so into the
# program's folder given as the argument, puts this folder's settings file there (pointed at the
# stand-ins) where it holds none yet, maps the services' host names to 127.0.0.1, makes a local
# CA and a server certificate for them (once), trusts the CA, and (re)starts services.py.
set -euo pipefail
stubs=$(cd "$(dirname "$0")" && pwd)
out=${1:?usage: setup.sh PROGRAM_FOLDER}
store=${OBROTRA_STORE:-/tmp/obrotra-stand-ins}
hosts="clublog.org robot.hrdlog.net logbook.qrz.com lotw.arrl.org www.eqsl.cc"

mkdir -p "$out" "$store"
chmod 1777 "$store"
gcc -shared -fPIC -o "$out/libuser32.so" "$stubs/user32.c"
gcc -shared -fPIC -o "$out/liburlmon.so" "$stubs/urlmon.c" -lcurl
# The build copies src's settings file, every value empty, beside the exe: that counts as none.
settings="$out/obroTra_settings.ini"
if [ ! -e "$settings" ] || cmp -s "$settings" "$stubs/../src/obroTra_settings.ini"; then
    sed "s|@STUBS@|$stubs|" "$stubs/obroTra_settings.ini" > "$settings"
fi

grep -q "^127.0.0.1 $hosts\$" /etc/hosts || echo "127.0.0.1 $hosts" >> /etc/hosts

cd "$store"
if [ ! -e server.crt ]; then
    openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=obroTra stand-in CA" \
        -keyout ca.key -out ca.crt 2>/dev/null
    openssl req -newkey rsa:2048 -nodes -subj "/CN=stand-in services" \
        -keyout server.key -out server.csr 2>/dev/null
    printf 'subjectAltName=%s\n' "$(printf 'DNS:%s,' $hosts | sed 's/,$//')" > server.ext
    openssl x509 -req -in server.csr -CA ca.crt -CAkey ca.key -CAcreateserial -days 3650 \
        -extfile server.ext -out server.crt 2>/dev/null
fi
cp ca.crt /usr/local/share/ca-certificates/obrotra-stand-in-ca.crt
update-ca-certificates >/dev/null 2>&1

[ -e services.pid ] && kill "$(cat services.pid)" 2>/dev/null && sleep 1
nohup python3 "$stubs/services.py" "$store" server.crt server.key > services.log 2>&1 &
echo $! > services.pid
for _ in $(seq 50); do
    curl -fs http://www.eqsl.cc/DownloadedFiles/eQSLMemberList.csv > /dev/null && exit 0
    sleep 0.2
done
echo "services.py did not start; see $store/services.log" >&2
exit 1
