#!/bin/bash
# Starts the Services stand-in (PACs, SAT, validator/licence, Google) on 127.0.0.1:8085, if nothing answers
# there yet, and waits for its port.
cd "$(dirname "$0")/../.." || exit 1
up() { (exec 3<>/dev/tcp/127.0.0.1/8085) 2>/dev/null; }
if ! up; then
  [ -f stubs/Services/bin/Debug/Services.exe ] || dotnet build stubs/Services/Services.csproj -v q || exit 1
  mono stubs/Services/bin/Debug/Services.exe > /tmp/services-stand-in.log 2>&1 &
fi
for i in $(seq 1 60); do
  if up; then echo "Services stand-in up on 127.0.0.1:8085"; exit 0; fi
  sleep 0.5
done
echo "Services stand-in did not start; see /tmp/services-stand-in.log" >&2
exit 1
