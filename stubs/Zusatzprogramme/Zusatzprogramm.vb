' Platzhalter für die Zusatzprogramme des Herstellers, die HPR6 aus seinem Programmordner startet
' (Planungsbaustein.exe, HPRBestandsanalyse.exe, Auswertung.exe, HPRKostenzuordnung.exe, HPRExport.exe),
' und für seinen Updater (HPRUpdate.exe): ein Programm, unter jedem dieser Namen gebaut. Es zeigt nur die
' Befehlszeile, mit der es gestartet wurde.
Module Zusatzprogramm

    Sub Main()
        MessageBox.Show(Environment.CommandLine, IO.Path.GetFileName(Application.ExecutablePath))
    End Sub

End Module
