# Sourced by the start scripts: starts the SQL Server stand-in on port FF_PORT (default 1433) with its data in
# FF_DATA (default ~/.ff-sqldata), unless something listens on that port already, and waits until it listens.
port=${FF_PORT:-1433}
data=${FF_DATA:-$HOME/.ff-sqldata}
mkdir -p "$data"
if ! (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null; then
  mono bin/SqlServerStandIn.exe --port "$port" --data "$data" >"$data/server.log" 2>&1 &
  for i in $(seq 1 100); do (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.2; done
fi
