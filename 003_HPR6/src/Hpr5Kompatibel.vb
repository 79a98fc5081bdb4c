''' <summary>
''' Turns a template (Vorlage) name into the name HPR6 uses. It accepts both short saved forms and
''' long names. An empty argument falls back to the syspar setting "aktVorlage", which itself
''' defaults to EStG Teilwertverfahren. Unknown names also end as EStG Teilwertverfahren.
''' </summary>
Module Hpr5Kompatibel

    ''' <summary>
    ''' These are the short saved names. The Select below maps the BilMoG, modified Teilwert, PUC
    ''' and IFRS forms to longer HGB or IFRS names.
    ''' </summary>
    Friend Const vorlageHGBTeilWertVerfahrenSAVE As String = "HGB Teilwertverfahren"
    Friend Const vorlageESTGSAVE As String = "EStG Teilwertverfahren"
    Friend Const vorlageHGBBilmogSAVE As String = "BilMoG"
    Friend Const vorlageMODTwvSAVE As String = "modifiziertes Teilwertverfahren" '13.7.2018
    Friend Const vorlagePUCSAVE As String = "PUC" '13.7.2018
    Friend Const vorlageIFRSSAVE As String = "IFRS"

    Friend Function RGVorlage2HPR6Vorlage(ByVal pVorlage As String) As String
        Dim aVorlage As String
        If pVorlage = "" Then
            aVorlage = sysparFNC.getSysPar("aktVorlage", vorlageESTGSAVE)
        Else
            aVorlage = pVorlage
        End If

        Select Case aVorlage
            ' Example: "BilMoG" becomes "HGB Anwartschaftsbarwertverfahren", and "PUC" becomes
            ' "HGB Anwartschaftsbarwertverfahren (PUC)".
            Case "HGB Anwartschaftsbarwertverfahren", vorlageHGBBilmogSAVE, "HGB Anwartschaftsbarwertverfahren"
                aVorlage = "HGB Anwartschaftsbarwertverfahren"
            ' The EStG and HGB Teilwert names map to themselves.
            Case vorlageESTGSAVE, vorlageESTGSAVE
                aVorlage = vorlageESTGSAVE
            Case vorlageHGBTeilWertVerfahrenSAVE, vorlageHGBTeilWertVerfahrenSAVE
                aVorlage = vorlageHGBTeilWertVerfahrenSAVE
            Case "HGB modifiziertes Teilwertverfahren nach Engbroks", vorlageMODTwvSAVE
                aVorlage = "HGB modifiziertes Teilwertverfahren nach Engbroks"
            Case "HGB Anwartschaftsbarwertverfahren (PUC)", vorlagePUCSAVE
                aVorlage = "HGB Anwartschaftsbarwertverfahren (PUC)"
            Case "IFRS (IAS 19) Anwartschaftsbarwertverfahren", vorlageIFRSSAVE
                aVorlage = "IFRS (IAS 19) Anwartschaftsbarwertverfahren"
            Case "" : aVorlage = vorlageESTGSAVE
            ' Any unmatched text, including an empty stored setting, falls back to EStG
            ' Teilwertverfahren.
            Case Else : aVorlage = vorlageESTGSAVE
        End Select

        Return aVorlage
    End Function


End Module
