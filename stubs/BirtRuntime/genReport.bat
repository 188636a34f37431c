#!/bin/sh
# Stand-in for genReport, the command of the BIRT report engine runtime (an outside Java program).
# Same options: -f HTML|PDF, -o <output folder>, -t <type>, -p "name=value" (repeated), then the
# report design. It writes <output folder>/<design name>.HTML (or .PDF) with the design's label and
# text items and the parameter values; no data sets are run. Paths may use backslashes.
format=HTML; out=.; params=""
while [ $# -gt 1 ]; do
  case "$1" in
    -f) format=$2; shift 2 ;;
    -o) out=$(printf '%s' "$2" | tr '\\' '/'); shift 2 ;;
    -t) shift 2 ;;
    -p) params="$params$2
"; shift 2 ;;
    *) shift ;;
  esac
done
design=$(printf '%s' "$1" | tr '\\' '/')
if [ ! -f "$design" ]; then echo "Report design $design not found"; exit 1; fi
name=$(basename "$design"); name=${name%.*}
# A label's text and a text item's content may run over several lines: the design is read as one
# line cut after each text property.
texts=$(tr '\r\n' '  ' < "$design" | sed -e 's:</text-property>:&\
:g' | sed -n -e 's:.*<text-property name="text">\(.*\)</text-property>.*:\1:p' \
  -e 's:.*<text-property name="content"><!\[CDATA\[\(.*\)\]\]></text-property>.*:\1:p')
mkdir -p "$out"
if [ "$format" = "PDF" ]; then
  line=$(printf '%s' "$texts" | tr '\n()\\' ' []/')
  stream="BT /F1 12 Tf 40 800 Td ($line) Tj ET"
  {
    echo "%PDF-1.4"
    echo "1 0 obj << /Type /Catalog /Pages 2 0 R >> endobj"
    echo "2 0 obj << /Type /Pages /Kids [3 0 R] /Count 1 >> endobj"
    echo "3 0 obj << /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Contents 4 0 R /Resources << /Font << /F1 5 0 R >> >> >> endobj"
    echo "4 0 obj << /Length ${#stream} >> stream"
    echo "$stream"
    echo "endstream endobj"
    echo "5 0 obj << /Type /Font /Subtype /Type1 /BaseFont /Helvetica >> endobj"
    echo "trailer << /Root 1 0 R >>"
    echo "%%EOF"
  } > "$out/$name.PDF"
else
  {
    echo "<html><head><title>$name</title></head><body>"
    printf '%s\n' "$texts" | sed -e '/^$/d' -e 's:.*:<div>&</div>:'
    printf '%s' "$params" | sed -e '/^$/d' -e 's|^\([^=]*\)=\(.*\)$|<div class="parameter">\1: \2</div>|'
    echo "</body></html>"
  } > "$out/$name.HTML"
fi
echo "Report $name written as $format"
