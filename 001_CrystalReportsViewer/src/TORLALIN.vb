''' <summary>
''' Die Hochrechnung des Bestands rechnet HPR6 (Modul TORLALIN). Diese Bibliothek läuft in dessen
''' Prozess und ruft sie dort auf.
''' </summary>
Friend Module TORLALIN

    Friend Function getHochrechnungMDS(ByVal mid As Long, ByVal jeMandant As Boolean) As DataSet
        Dim hpr6 As Type = Reflection.Assembly.GetEntryAssembly().GetType("HPR6.TORLALIN", True)
        Dim fn As Reflection.MethodInfo = hpr6.GetMethod("getHochrechnungMDS", Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
        Dim ds As New dsTORLALIN
        ds.Merge(CType(fn.Invoke(Nothing, New Object() {mid, jeMandant}), DataSet))
        Return ds
    End Function

End Module
