#!/bin/sh
# Stand-in for AMASS 3.1 (an outside program that is not to be had here). CALNEVIO's AMASS report
# puts microbiology_data.xlsx and dictionary_for_microbiology_data.xlsx in the AMASS folder, runs
# AMASS.bat there and takes AMR_surveillance_report.pdf back. This stand-in checks that the data
# file came and writes a one-page PDF saying the real tool is absent. Exit code 1 if the data is missing.
cd "$(dirname "$0")" || exit 1
if [ ! -f microbiology_data.xlsx ]; then
  echo "AMASS stand-in: microbiology_data.xlsx is missing" >&2
  exit 1
fi
cat > AMR_surveillance_report.pdf <<'PDF'
%PDF-1.4
1 0 obj
<< /Type /Catalog /Pages 2 0 R >>
endobj
2 0 obj
<< /Type /Pages /Kids [3 0 R] /Count 1 >>
endobj
3 0 obj
<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Contents 4 0 R /Resources << /Font << /F1 5 0 R >> >> >>
endobj
4 0 obj
<< /Length 120 >>
stream
BT /F1 11 Tf 50 790 Td (AMASS stand-in: the AMASS 3.1 tool is not installed; microbiology_data.xlsx was received.) Tj ET
endstream
endobj
5 0 obj
<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>
endobj
xref
0 6
0000000000 65535 f 
0000000009 00000 n 
0000000058 00000 n 
0000000115 00000 n 
0000000241 00000 n 
0000000412 00000 n 
trailer
<< /Size 6 /Root 1 0 R >>
startxref
482
%%EOF
PDF
exit 0
