''' <summary>
''' Holds the global settings. Each settings group is one shared Parameter object, created when the
''' class is first used and then shared by all code in the program. This class only creates the
''' objects and fills in no values. Anything read before loading is whatever a new Parameter holds.
''' </summary>
Public Class Programmoptionen
    'Systemparameter
    Public Shared PARSY1 As New Parameter 'Grundeinstellungen (Parameter.vb)
    Public Shared PARSY2 As New Parameter 'Drucker Teil 1 (Parameter.vb)
    Public Shared PARSY3 As New Parameter 'Drucker Teil 2 (Parameter.vb)
    Public Shared PARSY4 As New Parameter 'Drucker Teil 3 (Parameter.vb)
    Public Shared PARSY5 As New Parameter 'Drucker Teil 4 (Parameter.vb)
    Public Shared PARSY6 As New Parameter 'Fakturabetrachtung (Parameter.vb)
    Public Shared PARSY7 As New Parameter 'Ausgabewege (Parameter.vb)
    Public Shared PARSY8 As New Parameter 'Zugferd (Parameter.vb)
    Public Shared PARSY9 As New Parameter 'Aufträge aus CamCope
    'VK-Einstellungen
    Public Shared PARVK0 As New Parameter 'Artikelbezeichnungen
    Public Shared PARVK1 As New Parameter 'Auftragsbestätigung
    Public Shared PARVK2 As New Parameter 'Versandgrunddaten, Lieferschein
    Public Shared PARVK3 As New Parameter 'Faktura
    Public Shared PARVK4 As New Parameter 'Mahnwesen
    Public Shared PARVK5 As New Parameter 'Projektleiter, Vertriebsbeauftragter
    Public Shared PARVK6 As New Parameter 'Provision
    'Kapazitätsmanagement
    Public Shared PARKM1 As New Parameter 'Kapazitätstypen
    Public Shared PARKM2 As New Parameter 'Downtime Bezeichnung
    Public Shared PARKM3 As New Parameter 'Downtime für die Kapazitätmanagement rot markierung
    Public Shared PARKM4 As New Parameter 'Stundensatz zur Berechnung von Ein-/Ausrichtzeiten
    Public Shared PARKM5 As New Parameter 'Maschinenallbel. Masch. mit E/A-zeiten 888 6
    Public Shared PARKM6 As New Parameter 'Maschinenst. Masch. mit E/A aber 0 Zeiten 888 0
    Public Shared PARKM7 As New Parameter 'Druck-Protokoll zus. Sp. NebenMaschinen 888 0
    Public Shared PARKM8 As New Parameter 'Auftrag Startdatum = Auftragsdatum
    Public Shared PARKM9 As New Parameter 'inkl. Auslastung
    'Produktion-Buchhaltung
    Public Shared PARPJA As New Parameter 'Verarbeitung standardmäßig auf "aktuelles Jahr"
    Public Shared PAROL1 As New Parameter 'Buchungen speichern
    'Produktion-Tabletcontrol
    Public Shared PARPLT As New Parameter 'Einstellungen zur PLT-Datei Erstellung
    'Produktion-Maceschnitte
    Public Shared PARTAP As New Parameter 'Umsetzung Taptimer
    Public Shared PARKMP As New Parameter 'Maschinlaufrichtung der Maschinen pruefen
    Public Shared PARMNG As New Parameter 'Maschinenliste zusaetzlich in das Druckprotokoll
    Public Shared PARELB As New Parameter 'Prüfen Doppelbelegung von Maschinen bei Start von Auftrag
    'Produktion-Finish
    Public Shared PARFB1 As New Parameter 'Finish-Barcode Werkstückeindeutig
    Public Shared PARFB2 As New Parameter 'Finish-Barcode eine Ausgabe pro Auftragsposition
    'Produktion-Planungscontrol
    Public Shared PARPC1 As New Parameter 'individuelles Druckformat Fertigungsliste
    Public Shared PARPC2 As New Parameter 'Fertigungsliste inkl. Produktionsdetails
    Public Shared PARPC3 As New Parameter 'Fertigungsliste sortieren nach Material
    Public Shared PARPC4 As New Parameter 'Fertigungsliste inkl. Barcode
    Public Shared PARPC5 As New Parameter 'Nachdruck der Materialscheine auf RJP kein gelb
    'Produktion-Jobansicht
    Public Shared PARPJ0 As New Parameter 'Assistent Eigene Mischung
    'Intern
    Public Shared PARIN1 As New Parameter 'Einstellungen zur Druckvorlage Bearbeitungszeiten bei den Kofferhandlungen
    'Lagerverwaltung Lager-Extern
    Public Shared PARELO As New Parameter 'automatisches Abbuchen von externem Lager bei Fertigmeldung externer Coperings
    'Standard
    Public Shared PARWWW As New Parameter 'Darstellung im Internet
    Public Shared PARSTD As New Parameter 'Standarddarstellung
    'Optionen
    Public Shared PAROPT As New Parameter 'Programm schneller machen

End Class
