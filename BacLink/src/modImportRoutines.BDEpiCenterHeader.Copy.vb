' Rewrites the column-heading line of an import file into a fixed set of English column names,
' whichever of several languages the file was written in. A single method runs an ordered chain of
' String.Replace calls, grouped by language, and hands the rewritten line back through its ByRef
' parameter. Every block runs on every heading, and a key that does not occur leaves the string as
' it was. Each call works on the output of the one before it. So the order of calls inside a block
' decides the result when one key is contained in another.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports System.Text.RegularExpressions




Namespace BacLink
Partial Module modImportRoutines

	''' <summary>
	''' Takes the raw heading line ByRef and overwrites the caller's variable with the rewritten
	''' text; nothing is returned. The line is handled as one string, not split into fields. Each
	''' key is therefore matched as a substring anywhere in the line, every occurrence is replaced,
	''' and a key also hits text inside a longer heading that contains it. TheHeading must not be
	''' Nothing, or the first Replace call throws a NullReferenceException; an empty string passes
	''' through unchanged.
	''' </summary>
	Private Sub FixBDEpiCenterLabProHeader(ByRef TheHeading As String)

		Dim TheDelim As String
		TheDelim = g_BaclinkConfig.ImportFile.FieldDelimiter

		' String.Replace compares ordinally, so a key matches only where the heading holds exactly
		' the same characters in the same case; this rule governs every block below. All blocks
		' map onto the same English names, so after the call the line uses a single vocabulary
		' whatever language the file used.
		TheHeading = TheHeading.Replace("?? ID", "Patient ID")
		TheHeading = TheHeading.Replace("????", "Patient Name")
		TheHeading = TheHeading.Replace("??????", "Patient Birth Date")
		TheHeading = TheHeading.Replace("????", "Patient Sex")
		TheHeading = TheHeading.Replace("????? ID", "Specimen Client ID")
		TheHeading = TheHeading.Replace("????", "Specimen Hospital Service")
		TheHeading = TheHeading.Replace("?????", "Specimen Hospital Service Group")
		TheHeading = TheHeading.Replace("?????", "Specimen Room #")
		TheHeading = TheHeading.Replace("????/??", "Admission Date / Time")
		TheHeading = TheHeading.Replace("??????", "Ordering Physician Name")
		TheHeading = TheHeading.Replace("??????/??", "Specimen Collection Date/Time")
		TheHeading = TheHeading.Replace("????", "Specimen Type")
		TheHeading = TheHeading.Replace("?????", "Specimen Type Group")
		TheHeading = TheHeading.Replace("????????", "Specimen Body Site")
		TheHeading = TheHeading.Replace("??????/??", "Specimen Finalized Date/Time")
		TheHeading = TheHeading.Replace("???", "Accession #")
		TheHeading = TheHeading.Replace("?????", "Isolate #")
		TheHeading = TheHeading.Replace("?????????", "Isolate Organism Name")
		TheHeading = TheHeading.Replace("?????????", "Isolate Antimicrobial Name")
		TheHeading = TheHeading.Replace("?????????", "Isolate Antimicrobial Diameter")
		TheHeading = TheHeading.Replace("??????? MIC", "Isolate Antimicrobial MIC")
		TheHeading = TheHeading.Replace("????????? SIR ??", "Isolate Antimicrobial Final SIR Result")
		TheHeading = TheHeading.Replace("????? LIS ???", "Isolate Suppress from LIS")
		TheHeading = TheHeading.Replace("??????", "Isolate Classification")
		TheHeading = TheHeading.Replace("??????", "Exclude Frm Stats")
		TheHeading = TheHeading.Replace("??????????? 1", "Resistance Marker1")
		TheHeading = TheHeading.Replace("??????????? 2", "Resistance Marker2")
		TheHeading = TheHeading.Replace("??????????? 3", "Resistance Marker3")
		TheHeading = TheHeading.Replace("??????????? 4", "Resistance Marker4")
		TheHeading = TheHeading.Replace("??????????? 5", "Resistance Marker5")
		TheHeading = TheHeading.Replace("??????/????", "Isolate Preliminary/Final Status")

		'Français
		TheHeading = TheHeading.Replace("ID patient", "Patient ID")
		TheHeading = TheHeading.Replace("Nom patient", "Patient Name")
		TheHeading = TheHeading.Replace("Date de naissance du patient", "Patient Birth Date")
		TheHeading = TheHeading.Replace("Sexe patient", "Patient Sex")
		TheHeading = TheHeading.Replace("Correspondant", "Specimen Client ID")
		' The group key runs before the plain service key because "Service hospitalier" occurs
		' inside it with the same case. In the other order, "Groupe du Service hospitalier" would
		' first become "Groupe du Specimen Hospital Service", and this line would then find
		' nothing, leaving a half-translated heading.
		TheHeading = TheHeading.Replace("Groupe du Service hospitalier", "Specimen Hospital Service Group")
		TheHeading = TheHeading.Replace("Service hospitalier", "Specimen Hospital Service")
		' "N°" here is written with the degree sign; under ordinal matching, a heading that uses
		' the masculine ordinal indicator "º" or a plain "No" is a different string and stays
		' untranslated.
		TheHeading = TheHeading.Replace("N° de chambre de l'échantillon", "Specimen Room #")
		' The slash in keys such as "D/H d'admission" is matched as a plain character, because
		' Replace does no pattern matching and needs no escaping.
		TheHeading = TheHeading.Replace("D/H d'admission", "Admission Date / Time")
		' Accented letters must arrive in the same Unicode form as in these literals. An "é"
		' stored as a plain "e" followed by a combining accent does not match "médecin" ordinally,
		' so the key only hits precomposed text.
		TheHeading = TheHeading.Replace("Nom du médecin prescripteur", "Ordering Physician Name")
		TheHeading = TheHeading.Replace("D/H de prélèvement échantillon", "Specimen Collection Date/Time")
		' "Type d'échantillon" appears inside "Groupe de type d'échantillons" only with a
		' lowercase "t". The case-sensitive match therefore leaves the group heading for its own
		' line, and these two calls could run in either order.
		TheHeading = TheHeading.Replace("Type d'échantillon", "Specimen Type")
		TheHeading = TheHeading.Replace("Groupe de type d'échantillons", "Specimen Type Group")
		TheHeading = TheHeading.Replace("Zone de prélèvement de l'échantillon", "Specimen Body Site")
		TheHeading = TheHeading.Replace("D/H de finalisation échantillon", "Specimen Finalized Date/Time")
		TheHeading = TheHeading.Replace("N° d'examen", "Accession #")
		TheHeading = TheHeading.Replace("N° isolat", "Isolate #")
		TheHeading = TheHeading.Replace("Nom de l'organisme isolé", "Isolate Organism Name")
		TheHeading = TheHeading.Replace("Nom de l'antibiotique pour l'isolat", "Isolate Antimicrobial Name")
		TheHeading = TheHeading.Replace("Diamètre d'antibiotique pour l'isolat", "Isolate Antimicrobial Diameter")
		TheHeading = TheHeading.Replace("CMI de l'antibiotique pour l'isolat", "Isolate Antimicrobial MIC")
		TheHeading = TheHeading.Replace("Résultat SIR final à l'antibiotique de l'isolat", "Isolate Antimicrobial Final SIR Result")
		TheHeading = TheHeading.Replace("Isolat supprimé du SIL", "Isolate Suppress from LIS")
		TheHeading = TheHeading.Replace("Classification de l'isolat", "Isolate Classification")
		TheHeading = TheHeading.Replace("Exclure des statistiques", "Exclude Frm Stats")
		' The trailing digit is part of each key, so each of the five marker headings lands on its
		' own numbered target. For example, "Nom du marqueur de résistance de l'isolat 3" becomes
		' "Resistance Marker3", with no space before the digit in the result.
		TheHeading = TheHeading.Replace("Nom du marqueur de résistance de l'isolat 1", "Resistance Marker1")
		TheHeading = TheHeading.Replace("Nom du marqueur de résistance de l'isolat 2", "Resistance Marker2")
		TheHeading = TheHeading.Replace("Nom du marqueur de résistance de l'isolat 3", "Resistance Marker3")
		TheHeading = TheHeading.Replace("Nom du marqueur de résistance de l'isolat 4", "Resistance Marker4")
		TheHeading = TheHeading.Replace("Nom du marqueur de résistance de l'isolat 5", "Resistance Marker5")
		TheHeading = TheHeading.Replace("Etat préliminaire/final de l'isolat", "Isolate Preliminary/Final Status")

		'Deutsch
		TheHeading = TheHeading.Replace("Patienten-ID", "Patient ID")
		' German headings. Where one key is the start of a longer key, the longer one is applied
		' first. For example, "Probenmaterial-Gruppe" is rewritten before "Probenmaterial" could
		' match its front.
		TheHeading = TheHeading.Replace("Patientenname", "Patient Name")
		' This key starts with "Patient ", as several English targets do. Neither "Patient ID" nor
		' "Patient Name", already written by earlier calls, contains "Patient Geburtsdatum", so
		' output from earlier lines is not rewritten a second time here.
		TheHeading = TheHeading.Replace("Patient Geburtsdatum", "Patient Birth Date")
		TheHeading = TheHeading.Replace("Patient Geschlecht", "Patient Sex")
		TheHeading = TheHeading.Replace("Probe Kunden-ID", "Specimen Client ID")
		TheHeading = TheHeading.Replace("Probe Krankenhausabteilung Gruppe", "Specimen Hospital Service Group")
		TheHeading = TheHeading.Replace("Probe Krankenhausabteilung", "Specimen Hospital Service")
		TheHeading = TheHeading.Replace("Probe Zimmer-Nr", "Specimen Room #")
		TheHeading = TheHeading.Replace("Einweisung Datum/Zeit", "Admission Date / Time")
		TheHeading = TheHeading.Replace("Anfordernder Arzt Name", "Ordering Physician Name")
		TheHeading = TheHeading.Replace("Probenentnahme Datum/Zeit", "Specimen Collection Date/Time")
		TheHeading = TheHeading.Replace("Probenmaterial-Gruppe", "Specimen Type Group")
		TheHeading = TheHeading.Replace("Probenmaterial", "Specimen Type")
		TheHeading = TheHeading.Replace("Probe Entnahmestelle", "Specimen Body Site")
		TheHeading = TheHeading.Replace("Probe Endgültig Datum/Zeit", "Specimen Finalized Date/Time")
		TheHeading = TheHeading.Replace("Probennummer", "Accession #")
		TheHeading = TheHeading.Replace("Isolat-Nr", "Isolate #")
		TheHeading = TheHeading.Replace("Isolat Organismus Name", "Isolate Organism Name")
		TheHeading = TheHeading.Replace("Isolat Antibiotikum Name", "Isolate Antimicrobial Name")
		TheHeading = TheHeading.Replace("Antibiotika-Durchmesser des Isolats", "Isolate Antimicrobial Diameter")
		TheHeading = TheHeading.Replace("Isolat Antibiotikum MHK", "Isolate Antimicrobial MIC")
		TheHeading = TheHeading.Replace("Isolat Antibiotikum Endgültig SIR Ergebnis", "Isolate Antimicrobial Final SIR Result")
		TheHeading = TheHeading.Replace("Isolat von LIS zurückgehalten", "Isolate Suppress from LIS")
		TheHeading = TheHeading.Replace("Isolatklassifikation", "Isolate Classification")
		' Ordinal matching treats "ß" and "ss" as different characters, so a heading spelled
		' "ausschliessen" keeps its original text. The same holds for umlauts such as the "ü" in
		' "zurückgehalten" above, which must be present as the single precomposed character.
		TheHeading = TheHeading.Replace("Von der Statistik ausschließen", "Exclude Frm Stats")
		TheHeading = TheHeading.Replace("Isolat Resistenzmerkmal-Name 1", "Resistance Marker1")
		TheHeading = TheHeading.Replace("Isolat Resistenzmerkmal-Name 2", "Resistance Marker2")
		TheHeading = TheHeading.Replace("Isolat Resistenzmerkmal-Name 3", "Resistance Marker3")
		TheHeading = TheHeading.Replace("Isolat Resistenzmerkmal-Name 4", "Resistance Marker4")
		TheHeading = TheHeading.Replace("Isolat Resistenzmerkmal-Name 5", "Resistance Marker5")
		TheHeading = TheHeading.Replace("Isolat Vorläufig/Endgültig Status", "Isolate Preliminary/Final Status")

		'Italiano
		TheHeading = TheHeading.Replace("ID paziente", "Patient ID")
		' Italian keys follow the same ordinal rule. Where a shorter key sits inside a longer one
		' here, the inner copy starts with a lowercase letter, so these lines do not depend on
		' running the longer key first.
		TheHeading = TheHeading.Replace("Nome paziente", "Patient Name")
		TheHeading = TheHeading.Replace("Data di nascita paziente", "Patient Birth Date")
		TheHeading = TheHeading.Replace("Sesso paziente", "Patient Sex")
		TheHeading = TheHeading.Replace("ID cliente campione", "Specimen Client ID")
		' This runs before the group key, and that works only because the group heading spells
		' "reparto" in lower case. Ordinal matching leaves "Gruppo reparto ospedaliero campione"
		' intact for the next line, which turns it into "Specimen Hospital Service Group".
		TheHeading = TheHeading.Replace("Reparto ospedaliero campione", "Specimen Hospital Service")
		TheHeading = TheHeading.Replace("Gruppo reparto ospedaliero campione", "Specimen Hospital Service Group")
		TheHeading = TheHeading.Replace("N stanza", "Specimen Room #")
		TheHeading = TheHeading.Replace("Data/ora ingresso", "Admission Date / Time")
		TheHeading = TheHeading.Replace("Nome medico richiedente", "Ordering Physician Name")
		TheHeading = TheHeading.Replace("Data/ora raccolta campione", "Specimen Collection Date/Time")
		' "Tipo campione" likewise does not touch "Gruppo tipo campione" because of the lowercase
		' "t" in the group heading.
		TheHeading = TheHeading.Replace("Tipo campione", "Specimen Type")
		TheHeading = TheHeading.Replace("Gruppo tipo campione", "Specimen Type Group")
		TheHeading = TheHeading.Replace("Provenienza corporea campione", "Specimen Body Site")
		TheHeading = TheHeading.Replace("Data/ora campione finalizzato", "Specimen Finalized Date/Time")
		TheHeading = TheHeading.Replace("N accesso", "Accession #")
		TheHeading = TheHeading.Replace("N isolato", "Isolate #")
		TheHeading = TheHeading.Replace("Nome organismo isolato", "Isolate Organism Name")
		TheHeading = TheHeading.Replace("Nome antibiotico isolato", "Isolate Antimicrobial Name")
		TheHeading = TheHeading.Replace("Diametro antibiotico isolato", "Isolate Antimicrobial Diameter")
		TheHeading = TheHeading.Replace("MIC antibiotico isolato", "Isolate Antimicrobial MIC")
		TheHeading = TheHeading.Replace("Risultato SIR finale antibiotico isolato", "Isolate Antimicrobial Final SIR Result")
		TheHeading = TheHeading.Replace("Sopprimi isolato da LIS", "Isolate Suppress from LIS")
		TheHeading = TheHeading.Replace("Classificazione isolato", "Isolate Classification")
		TheHeading = TheHeading.Replace("Escludere dalle statistiche", "Exclude Frm Stats")
		TheHeading = TheHeading.Replace("Nome marker di resistenza isolato 1", "Resistance Marker1")
		TheHeading = TheHeading.Replace("Nome marker di resistenza isolato 2", "Resistance Marker2")
		TheHeading = TheHeading.Replace("Nome marker di resistenza isolato 3", "Resistance Marker3")
		TheHeading = TheHeading.Replace("Nome marker di resistenza isolato 4", "Resistance Marker4")
		TheHeading = TheHeading.Replace("Nome marker di resistenza isolato 5", "Resistance Marker5")
		TheHeading = TheHeading.Replace("Stato preliminare/finale isolato", "Isolate Preliminary/Final Status")

		'Hellenic
		TheHeading = TheHeading.Replace("?  ?  ??", "Patient ID")
		' These keys are matched the same ordinal way as the rest. A key hits only where the
		' heading contains exactly the same characters, spaces included.
		TheHeading = TheHeading.Replace("?  ?  ?", "Patient Name")
		TheHeading = TheHeading.Replace("? ?  ? ????", "Patient Birth Date")
		TheHeading = TheHeading.Replace("?   ?", "Patient Sex")
		TheHeading = TheHeading.Replace("? ?  ? ? ? ? ? ? ?  ID", "Specimen Client ID")
		TheHeading = TheHeading.Replace("?  ?  ?   ?   ?  ? ?  ? ", "Specimen Hospital Service")
		TheHeading = TheHeading.Replace("????????????", "Specimen Hospital Service Group")
		TheHeading = TheHeading.Replace("??????", "Specimen Room #")
		TheHeading = TheHeading.Replace("????", "Admission Date / Time")
		TheHeading = TheHeading.Replace("????????", "Ordering Physician Name")
		TheHeading = TheHeading.Replace("??????", "Specimen Collection Date/Time")
		TheHeading = TheHeading.Replace("?????", "Specimen Type")
		TheHeading = TheHeading.Replace("?????????", "Specimen Type Group")
		TheHeading = TheHeading.Replace("??????", "Specimen Body Site")
		TheHeading = TheHeading.Replace("??????", "Specimen Finalized Date/Time")
		TheHeading = TheHeading.Replace("????", "Accession #")
		TheHeading = TheHeading.Replace("?????", "Isolate #")
		TheHeading = TheHeading.Replace("????", "Isolate Organism Name")

		TheHeading = TheHeading.Replace("???????", "Isolate Antimicrobial Name")
		TheHeading = TheHeading.Replace("????????", "Isolate Antimicrobial Diameter")
		TheHeading = TheHeading.Replace("?????? MIC", "Isolate Antimicrobial MIC")
		TheHeading = TheHeading.Replace("???????? SIR ??", "Isolate Antimicrobial Final SIR Result")
		TheHeading = TheHeading.Replace("LIS ????????", "Isolate Suppress from LIS")
		TheHeading = TheHeading.Replace("?????", "Isolate Classification")
		TheHeading = TheHeading.Replace("??????", "Exclude Frm Stats")
		TheHeading = TheHeading.Replace("????????1", "Resistance Marker1")
		TheHeading = TheHeading.Replace("????????2", "Resistance Marker2")
		TheHeading = TheHeading.Replace("???????? 3", "Resistance Marker3")
		TheHeading = TheHeading.Replace("???????? 4", "Resistance Marker4")
		TheHeading = TheHeading.Replace("???????? 5", "Resistance Marker5")
		TheHeading = TheHeading.Replace("?????? / ???????", "Isolate Preliminary/Final Status")

		'Português
		TheHeading = TheHeading.Replace("ID do Paciente", "Patient ID")
		TheHeading = TheHeading.Replace("Nome do Paciente", "Patient Name")
		TheHeading = TheHeading.Replace("Data de Nascimento do Paciente", "Patient Birth Date")
		TheHeading = TheHeading.Replace("Sexo do Paciente", "Patient Sex")
		TheHeading = TheHeading.Replace("ID do Cliente da Amostra", "Specimen Client ID")
		' The group key comes first because "Serviço Hospitalar da Amostra" occurs inside it with
		' the same capitalisation; the reverse order would leave "Grupo do Specimen Hospital
		' Service".
		TheHeading = TheHeading.Replace("Grupo do Serviço Hospitalar da Amostra", "Specimen Hospital Service Group")
		TheHeading = TheHeading.Replace("Serviço Hospitalar da Amostra", "Specimen Hospital Service")
		' Three Portuguese keys begin with "N°", but none of them contains another, so their
		' relative order has no effect on the result.
		TheHeading = TheHeading.Replace("N° do Quarto da Amostra", "Specimen Room #")
		TheHeading = TheHeading.Replace("Data/Hora de Admissão", "Admission Date / Time")
		TheHeading = TheHeading.Replace("Nome do Médico que Fez o Pedido", "Ordering Physician Name")
		TheHeading = TheHeading.Replace("Data/Hora de Colheita da Amostra", "Specimen Collection Date/Time")
		' The same ordering rule applies here. If "Tipo de Amostra" ran first, "Grupo do Tipo de
		' Amostra" would become "Grupo do Specimen Type", and this group key would no longer
		' match.
		TheHeading = TheHeading.Replace("Grupo do Tipo de Amostra", "Specimen Type Group")
		TheHeading = TheHeading.Replace("Tipo de Amostra", "Specimen Type")
		TheHeading = TheHeading.Replace("Zona do Corpo da Amostra", "Specimen Body Site")
		TheHeading = TheHeading.Replace("Data/Hora de Finalização da Amostra", "Specimen Finalized Date/Time")
		TheHeading = TheHeading.Replace("N° de Acesso", "Accession #")
		TheHeading = TheHeading.Replace("N° do Isolado", "Isolate #")
		TheHeading = TheHeading.Replace("Nome do Microrganismo do Isolado", "Isolate Organism Name")
		TheHeading = TheHeading.Replace("Nome do Antimicrobiano do Isolado", "Isolate Antimicrobial Name")
		TheHeading = TheHeading.Replace("Diâmetro do Antimicrobiano do Isolado", "Isolate Antimicrobial Diameter")
		TheHeading = TheHeading.Replace("CIM do Antimicrobiano do Isolado", "Isolate Antimicrobial MIC")
		TheHeading = TheHeading.Replace("Resultado SIR Final do Antimicrobiano do Isolado", "Isolate Antimicrobial Final SIR Result")
		TheHeading = TheHeading.Replace("Suprimir Isolado do LIS", "Isolate Suppress from LIS")
		TheHeading = TheHeading.Replace("Classificação do Isolado", "Isolate Classification")
		TheHeading = TheHeading.Replace("Excluir da Estatística", "Exclude Frm Stats")
		TheHeading = TheHeading.Replace("Nome do Marcador de Resistência do Isolado 1", "Resistance Marker1")
		TheHeading = TheHeading.Replace("Nome do Marcador de Resistência do Isolado 2", "Resistance Marker2")
		TheHeading = TheHeading.Replace("Nome do Marcador de Resistência do Isolado 3", "Resistance Marker3")
		TheHeading = TheHeading.Replace("Nome do Marcador de Resistência do Isolado 4", "Resistance Marker4")
		TheHeading = TheHeading.Replace("Nome do Marcador de Resistência do Isolado 5", "Resistance Marker5")
		TheHeading = TheHeading.Replace("Status de Preliminar/Final do Isolado", "Isolate Preliminary/Final Status")

		'Russian
		TheHeading = TheHeading.Replace("?? ????????", "Patient ID")
		' A key with no match returns the heading unchanged. Blocks for languages that do not
		' appear in the file therefore only scan the string, and the whole chain can run on any
		' heading without first working out its language.
		TheHeading = TheHeading.Replace("??? ????????", "Patient Name")
		TheHeading = TheHeading.Replace("???? ???????? ????????", "Patient Birth Date")
		TheHeading = TheHeading.Replace("??? ????????", "Patient Sex")
		TheHeading = TheHeading.Replace("?? ??????? ???????", "Specimen Client ID")
		TheHeading = TheHeading.Replace("???????? ??????????/????????? ???????", "Specimen Hospital Service")
		TheHeading = TheHeading.Replace("?????? ????????? ??????????/????????? ???????", "Specimen Hospital Service Group")
		TheHeading = TheHeading.Replace("????? ??????", "Specimen Room #")
		TheHeading = TheHeading.Replace("????/????? ???????????", "Admission Date / Time")
		TheHeading = TheHeading.Replace("??? ???????? ?????", "Ordering Physician Name")
		TheHeading = TheHeading.Replace("????/????? ?????? ???????", "Specimen Collection Date/Time")
		TheHeading = TheHeading.Replace("??? ???????/?????????", "Specimen Type")
		TheHeading = TheHeading.Replace("?????? ???? ???????/????????", "Specimen Type Group")
		TheHeading = TheHeading.Replace("???????????", "Specimen Body Site")
		TheHeading = TheHeading.Replace("?/? ?????????? ???????", "Specimen Finalized Date/Time")
		TheHeading = TheHeading.Replace("???????????? ?????", "Accession #")
		TheHeading = TheHeading.Replace("????? ?", "Isolate #")
		TheHeading = TheHeading.Replace("???????? M? ??????", "Isolate Organism Name")
		TheHeading = TheHeading.Replace("???????????? ??? ?? ?????? ??????", "Isolate Antimicrobial Name")
		TheHeading = TheHeading.Replace("??????? ??? ?? ?????? ??????", "Isolate Antimicrobial Diameter")
		TheHeading = TheHeading.Replace("??? ??? ??????", "Isolate Antimicrobial MIC")
		TheHeading = TheHeading.Replace("????????????? ????????? ????????(SIR) ??? ??????", "Isolate Antimicrobial Final SIR Result")
		TheHeading = TheHeading.Replace("????????? ????? ?? ???", "Isolate Suppress from LIS")
		TheHeading = TheHeading.Replace("????????????? ??????", "Isolate Classification")
		TheHeading = TheHeading.Replace("????????? ?? ??????????", "Exclude Frm Stats")
		TheHeading = TheHeading.Replace("???????? ??????? ???????????? ?? ?????? ?????? 1", "Resistance Marker1")
		TheHeading = TheHeading.Replace("???????? ??????? ???????????? ?? ?????? ?????? 2", "Resistance Marker2")
		TheHeading = TheHeading.Replace("???????? ??????? ???????????? ?? ?????? ?????? 3", "Resistance Marker3")
		TheHeading = TheHeading.Replace("???????? ??????? ???????????? ?? ?????? ?????? 4", "Resistance Marker4")
		TheHeading = TheHeading.Replace("???????? ??????? ???????????? ?? ?????? ?????? 5", "Resistance Marker5")
		TheHeading = TheHeading.Replace("???????????????/????????????? ????????? ??????", "Isolate Preliminary/Final Status")

		'Español
		TheHeading = TheHeading.Replace("ID del paciente", "Patient ID")
		TheHeading = TheHeading.Replace("Nombre del paciente", "Patient Name")
		TheHeading = TheHeading.Replace("Fecha de nacimiento del paciente", "Patient Birth Date")
		TheHeading = TheHeading.Replace("Sexo del paciente", "Patient Sex")
		TheHeading = TheHeading.Replace("ID del cliente de la muestra", "Specimen Client ID")
		' The plain service key runs first, which is harmless because "Grupo de servicio de
		' hospital" spells "servicio" in lower case. The next line therefore still finds the full
		' group heading and yields "Specimen Hospital Service Group".
		TheHeading = TheHeading.Replace("Servicio de hospital", "Specimen Hospital Service")
		TheHeading = TheHeading.Replace("Grupo de servicio de hospital", "Specimen Hospital Service Group")
		TheHeading = TheHeading.Replace("N° de cama de la muestra", "Specimen Room #")
		TheHeading = TheHeading.Replace("Fecha/hora de admisión", "Admission Date / Time")
		TheHeading = TheHeading.Replace("Nombre del médico/petición", "Ordering Physician Name")
		TheHeading = TheHeading.Replace("Fecha/hora de recogida de la muestra", "Specimen Collection Date/Time")
		' "Tipo de muestra" does not match inside "Grupo de tipo de muestra" for the same case
		' reason, so the group heading is left for the following call.
		TheHeading = TheHeading.Replace("Tipo de muestra", "Specimen Type")
		TheHeading = TheHeading.Replace("Grupo de tipo de muestra", "Specimen Type Group")
		TheHeading = TheHeading.Replace("Zona del cuerpo", "Specimen Body Site")
		TheHeading = TheHeading.Replace("Fecha/hora de finalización de la muestra", "Specimen Finalized Date/Time")
		TheHeading = TheHeading.Replace("N° de acceso", "Accession #")
		TheHeading = TheHeading.Replace("N° aislado", "Isolate #")
		TheHeading = TheHeading.Replace("Nombre del organismo aislado", "Isolate Organism Name")
		TheHeading = TheHeading.Replace("Nombre del antibiótico de aislado", "Isolate Antimicrobial Name")
		TheHeading = TheHeading.Replace("Diámetro de inhibición antibiótica del aislado", "Isolate Antimicrobial Diameter")
		TheHeading = TheHeading.Replace("CMI del antibiótico del aislado", "Isolate Antimicrobial MIC")
		TheHeading = TheHeading.Replace("Resultado SIR final de antibiótico del aislado", "Isolate Antimicrobial Final SIR Result")
		TheHeading = TheHeading.Replace("Suprimir aislado del LIS", "Isolate Suppress from LIS")
		TheHeading = TheHeading.Replace("Clasificación del aislado", "Isolate Classification")
		TheHeading = TheHeading.Replace("Excluir de estadísticas", "Exclude Frm Stats")
		TheHeading = TheHeading.Replace("Nombre del marcador de resistencia del aislado 1", "Resistance Marker1")
		TheHeading = TheHeading.Replace("Nombre del marcador de resistencia del aislado 2", "Resistance Marker2")
		TheHeading = TheHeading.Replace("Nombre del marcador de resistencia del aislado 3", "Resistance Marker3")
		TheHeading = TheHeading.Replace("Nombre del marcador de resistencia del aislado 4", "Resistance Marker4")
		TheHeading = TheHeading.Replace("Nombre del marcador de resistencia del aislado 5", "Resistance Marker5")
		' After this last call the caller's variable holds the rewritten line. Heading text that
		' matched no key is left exactly as it came in, so such columns keep their original names.
		TheHeading = TheHeading.Replace("Estatus preliminar/final del aislado", "Isolate Preliminary/Final Status")

	End Sub


End Module
End Namespace
