#!/usr/bin/env bash
# Stand-in for the printer named "Microsoft Print to PDF" that Save as PDF and PRINT use: a private
# CUPS instance (Debian's cups-daemon) with one raw queue of that name whose device is a file, so
# every job printed to it lands in that file. Source this script: it starts the instance, waits for
# the queue, and exports CUPS_SERVER (its socket), PRINTER_STUB_OUTPUT (the file jobs land in) and
# PRINTER_STUB_PID (the daemon, to stop it).
dir=$(mktemp -d /tmp/printer-stub.XXXXXX)
chmod 755 "$dir"
mkdir -p "$dir/spool" "$dir/cache" "$dir/state" "$dir/out" "$dir/bin/monitor"
# CUPS sends a raw job to a file device only through a filter, so the queue gets a port monitor that
# copies the job as it is; the daemon's other helpers are its own.
for part in /usr/lib/cups/*; do ln -s "$part" "$dir/bin/"; done
printf '#!/bin/sh\nexec cat "${6:--}"\n' > "$dir/bin/monitor/copy"
chmod 755 "$dir/bin/monitor/copy"
cat > "$dir/cupsd.conf" <<CONF
Listen $dir/cups.sock
Listen 127.0.0.1:${PRINTER_STUB_PORT:-8631}
Browsing No
LogLevel warn
<Location />
  Order allow,deny
  Allow all
</Location>
CONF
cat > "$dir/cups-files.conf" <<CONF
ServerRoot $dir
ServerBin $dir/bin
RequestRoot $dir/spool
CacheDir $dir/cache
StateDir $dir/state
TempDir $dir/spool
ErrorLog $dir/error_log
AccessLog $dir/access_log
PageLog $dir/page_log
FileDevice Yes
CONF
cat > "$dir/printers.conf" <<CONF
<DefaultPrinter Microsoft Print to PDF>
DeviceURI file://$dir/out/printed.prn
PortMonitor copy
State Idle
Accepting Yes
</DefaultPrinter>
CONF
/usr/sbin/cupsd -f -c "$dir/cupsd.conf" -s "$dir/cups-files.conf" &
export PRINTER_STUB_PID=$!
export CUPS_SERVER=$dir/cups.sock
export PRINTER_STUB_OUTPUT=$dir/out/printed.prn
for _ in $(seq 50); do
    lpstat -p 2> /dev/null | grep -q "Microsoft Print to PDF" && break
    sleep 0.2
done
lpstat -p | grep "Microsoft Print to PDF"
