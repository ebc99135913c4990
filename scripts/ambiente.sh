# Prepara a máquina (Debian): Mono, Xvfb, a fila CUPS "Etiquetas" (cups-pdf) e o .NET SDK para compilar.
# Usa-se com "source" a partir dos outros scripts.
PACOTES="mono-complete xvfb xauth cups printer-driver-cups-pdf poppler-utils locales"
if ! dpkg -s $PACOTES >/dev/null 2>&1; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $PACOTES >/dev/null
fi
# pt_PT.UTF-8: o fator de preço escreve-se com vírgula
if ! locale -a | grep -qi '^pt_PT.utf8$'; then
  sed -i 's/^# *pt_PT.UTF-8/pt_PT.UTF-8/' /etc/locale.gen && locale-gen >/dev/null
fi
# a impressora: cupsd e uma fila cups-pdf que escreve cada trabalho em PDF em ~/PDF
for i in $(seq 40); do
  lpstat -r 2>/dev/null | grep -q "is running" && break
  pgrep -x cupsd >/dev/null || cupsd
  sleep 0.5
done
lpstat -p Etiquetas >/dev/null 2>&1 || lpadmin -p Etiquetas -E -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null
lpadmin -d Etiquetas
# o ecrã: Xvfb, se não houver um
if [ -z "$DISPLAY" ]; then
  export DISPLAY=:99
  if ! pgrep -f "Xvfb :99" >/dev/null; then
    # um Xvfb morto (e ainda por recolher) deixa o lock e o socket: o novo recusaria arrancar
    rm -f /tmp/.X99-lock /tmp/.X11-unix/X99
    (Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 &)
  fi
  # espera que o Xvfb aceite ligações: o primeiro teste que abre uma janela falharia, e os outros com ele
  for i in $(seq 40); do [ -S /tmp/.X11-unix/X99 ] && break; sleep 0.25; done
fi
export MONO_IOMAP=all
