#!/usr/bin/env bash
# Démarre SES et tout ce qu'il lui faut sur cette machine (en root) :
# PostgreSQL + le stand-in SQL Server, le stand-in SSO, l'annuaire slapd, le puits SMTP,
# mono-fastcgi-server4 derrière nginx. Arrêt : ./stop.sh
set -euo pipefail
ROOT="$(cd "$(dirname "$0")" && pwd)"
RUN="$ROOT/.run"
mkdir -p "$RUN"
export MONO_IOMAP=all
[ -f "$ROOT/002_SES/src/bin/SES.dll" ] || "$ROOT/build.sh"

# Les témoins de l'agent SSO sont posés pour .company.example : le site répond sous ce nom.
grep -q "ses.company.example" /etc/hosts || echo "127.0.0.1 ses.company.example" >> /etc/hosts

bash "$ROOT/stubs/SqlServer/start.sh" "$RUN"
bash "$ROOT/stubs/SsoServer/start.sh" "$RUN"
bash "$ROOT/stubs/directory/start.sh" "$RUN"

# Puits SMTP (ServeurMailSmtp = 127.0.0.1:25) : chaque courriel est écrit dans .run/mail.log.
if ! (exec 3<>/dev/tcp/127.0.0.1/25) 2>/dev/null; then
    nohup python3 -u -m smtpd -n -c DebuggingServer 127.0.0.1:25 > "$RUN/mail.log" 2>&1 &
    echo $! > "$RUN/smtp.pid"
fi

# Le site (port 9000) et l'exemple webAppStyle (port 9001) sous mono-fastcgi-server4.
start_fastcgi() { # nom dossier port
    nohup fastcgi-mono-server4 /applications=/:"$2" /socket=tcp:127.0.0.1:$3 /loglevels=Error \
        > "$RUN/$1.log" 2>&1 &
    echo $! > "$RUN/$1.pid"
}
start_fastcgi fastcgi-ses "$ROOT/002_SES/src/" 9000
start_fastcgi fastcgi-style "$ROOT/001_webAppStyle/src/" 9001

cat > "$RUN/nginx.conf" <<CONF
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events {}
http {
    access_log off;
    server {
        listen 8080;
        root $ROOT/002_SES/src;
        location / { fastcgi_pass 127.0.0.1:9000; include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO ""; fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name; }
    }
    server {
        listen 8082;
        root $ROOT/001_webAppStyle/src;
        location / { fastcgi_pass 127.0.0.1:9001; include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO ""; fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name; }
    }
}
CONF
nginx -c "$RUN/nginx.conf"

# Attend que le site réponde (la première requête compile les pages).
for i in $(seq 1 60); do
    code=$(curl -s -o /dev/null -w '%{http_code}' http://ses.company.example:8080/agent.aspx || true)
    [ "$code" != "000" ] && [ "$code" != "502" ] && break
    sleep 2
done
echo "SES: http://ses.company.example:8080/   webAppStyle: http://127.0.0.1:8082/"
