' Stand-in für den Jet/ACE-OLE-DB-Provider: das COM-Objekt "Microsoft.Jet.OLEDB.4.0", das
' CreateObject über seine ProgId findet. Der Code legt es nur zur Probe an (FrmBestand.Laden.vb,
' General.vb in 001 und 002): gelingt das, läuft der Prozess wie unter 32-Bit-Windows mit Jet.
Imports System.Runtime.InteropServices

Namespace Global.System.Data.OleDb

    <ProgId("Microsoft.Jet.OLEDB.4.0")>
    Friend NotInheritable Class JetProvider
    End Class

End Namespace
