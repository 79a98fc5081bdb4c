''' <summary>
''' Holds the product identifiers, registry key paths and update file names, and turns license flags
''' and a user role into shared global switches. ausbauStufe maps the license's property flags to
''' the edition text stufe and to glob_standard and glob_beamt. bausteinBerechtigung picks one of
''' four role routines to set the berechtigung flags, then derives the Bestand and Mandant
''' calculation rights from berechtigungBerechnung and glob_standard. Because it reads
''' glob_standard, which ausbauStufe sets, ausbauStufe should run before it for those rights to
''' match the license. IsLizenzPropertySet separately validates a license string against
''' productIDBaustein and reports one property flag.
''' </summary>
Module Produkt

    'Konstanten
    Friend Const productID As String = "PR50" 'interns
    Friend Const productID55 As String = "PR55" 'interns
    Friend Const productIDPL55 As String = "PL55" 'für mögliche Installation
    Friend Const productID60 As String = "PR60"
    Friend Const productID65 As String = "PR65"
    ''' <summary>
    ''' This is the product code that IsLizenzPropertySet hands to CheckLicence, so only licenses
    ''' issued for it pass there.
    ''' </summary>
    Friend Const productIDBaustein As String = "HPRB"
    Friend Const productLongName As String = "HPR Pensionsrückstellung"
    Friend Const header As String = productLongName 'für Berichte
    Friend Const currentUserSubKey As String =
       "Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application"
    Friend Const allUserSubKey As String =
       ".DEFAULT\Software\Qualelio Information GmbH\Pensionsrückstellung V.6.5\Application"
    Friend Const allLocalMachineKey As String =
       "Software\Qualelio Information GmbH\Pensionsrückstellung\Application"
    Friend Const currentUserSubKeyBaustein As String =
       "Software\Qualelio Information GmbH\HPR5Export\Application"
    Friend Const allUserSubKeyBaustein As String =
       ".DEFAULT\Software\Qualelio Information GmbH\HPR5Export\Application"
    Friend Const allLocalMachineKeyBaustein As String =
       "Software\Qualelio Information GmbH\HPR5Export\Application"
    Friend Const updateInfoFile As String = "update.xml"
    Friend Const updatePackageFile As String = "update65.exe"
    ''' <summary>
    ''' Aktualisierungsordner des Herstellers: Einstellung updateRootPath (HPR6.exe.config).
    ''' </summary>
    Friend ReadOnly Property updateRootPath As String
        Get
            ' Read from My.Settings on every access, so a changed setting is seen without
            ' restarting this module.
            Return My.Settings.updateRootPath
        End Get
    End Property

    'Globale Variablen

    Friend nurServerReps As Boolean = False
    Friend Sub ausbauStufe(ByVal LicenceClass As lizenz)

        '  zur Info:
        ' -	wenn BV   x oder beamt  = 1 dann 
        '   Stufe = "Kommunal"
        '  sonst wenn Offen = 1 oder Guta = 1 dann 
        ' Stufe = Professional "
        '  sonst wenn unbefristet = 1 dann 
        ' Stufe = Standard "
        ' LicFree = 2 BV erl.
        ' LicFree = 1 Offen erl.
        ' LicFree = 0 Standard

        '	o  Ausbaustufe "Standard" 
        '    -	wenn LicFree = 0 dann
        '  	 glob_standard = true
        '    -	bei glob_standard = true
        '  	  ausschließlich Standardberechnung ohne Erweiterung
        '  o   Ausbaustufe "Kommunal"       
        '    -	wenn LicFree = 2 dann
        '  	 glob_beamt = true
        '  o  Ausbaustufe "Professional"
        '    -	wenn LicFree = 1 dann
        '  	 glob_beamt = false

        'Ausgabe Menüzeile Hauptfenster

        If LicenceClass.PropertiesAsBool(2) Then
            stufe = "Kommunal"
        ElseIf LicenceClass.PropertiesAsBool(1) Then
            stufe = "Professional"
        Else
            stufe = "Standard"
        End If

        ' Uses the same precedence as the stufe block above; the two chains must be changed
        ' together or the menu text and the calculation mode will disagree.
        If LicenceClass.PropertiesAsBool(2) Then
            glob_standard = False : glob_beamt = True
        ElseIf LicenceClass.PropertiesAsBool(1) Then
            glob_standard = False : glob_beamt = False
        Else
            glob_standard = True : glob_beamt = False
        End If
    End Sub
    Friend Sub bausteinBerechtigung(ByVal rolle As String)

        ' An empty role gets full admin rights; any other unlisted role matches no Case and leaves
        ' every flag at whatever it held before.
        Select Case rolle

            Case "admin", "" 'alles ohne jegliche Einschränkung
                admin()
            Case "berechner" 'Berechnung, Edit, N, D, M
                berechner()

            Case "verwalter" 'kein Berechnung / Lizenz/ Bestandsverwaltung
                verwalter()
            Case "revision" 'RG und Anzeigen. Sonst nichts

                revision()
        End Select


        ' Calculation on Bestand or Mandant needs both the role right and a non-Standard edition;
        ' for example berechner under a Standard license has berechtigungBerechnung True but both
        ' derived flags False, while verwalter and revision always end up False.
        berechtigungBestandBerechnen = If(berechtigungBerechnung _
                                              AndAlso Not glob_standard, True, False)


        berechtigungMandantBerechnen = If(berechtigungBerechnung _
                                              AndAlso Not glob_standard, True, False)

    End Sub
    ''' <summary>
    ''' Everything is granted outright except the flags tied to the eakte and gutachten options and
    ''' to glob_BV, which follow those switches.
    ''' </summary>
    Friend Sub admin()
        berechtigungSpeichern = True
        berechtigungEakteSpeichern = option_eakte
        berechtigungPersonenMove = True
        berechtigungDelete = True
        berechtigungNeu = True
        berechtigungBerechnung = True
        berechtigungSperrungDelete = True
        berechtigungEigenesKWaendern = True
        berechtigungDatenbankKW = True
        berechtigungBV = glob_BV
        berechtigungBHTAendern = True
        berechtigungParamEakte = option_eakte
        berechtigungEakteSehen = option_eakte
        berechtigungImpExp = True
        berechtigungLizenz = True
        berechtigungUniSS = True
        berechtigungDBPflege = True
        berechtigungRG = True
        berechtigungGuta = option_gutachten
        berechtigungBestandOpen = True
        berechtigungRichttafeln = True


    End Sub
    ''' <summary>
    ''' Matches admin except that DatenbankKW, BV, ParamEakte and DBPflege are denied.
    ''' </summary>
    Friend Sub berechner()
        berechtigungSpeichern = True
        berechtigungEakteSpeichern = option_eakte
        berechtigungPersonenMove = True
        berechtigungDelete = True
        berechtigungNeu = True
        berechtigungBerechnung = True
        berechtigungSperrungDelete = True
        berechtigungEigenesKWaendern = True
        berechtigungDatenbankKW = False
        berechtigungBV = False
        berechtigungBHTAendern = True
        berechtigungParamEakte = False
        berechtigungEakteSehen = option_eakte
        berechtigungImpExp = True
        berechtigungLizenz = True
        berechtigungUniSS = True
        berechtigungDBPflege = False
        berechtigungRG = True
        berechtigungGuta = option_gutachten
        berechtigungBestandOpen = True
        berechtigungRichttafeln = True

    End Sub
    ''' <summary>
    ''' Like berechner but without calculation and without BHTAendern, which also forces both
    ''' derived calculation rights to False.
    ''' </summary>
    Friend Sub verwalter()
        berechtigungSpeichern = True
        berechtigungEakteSpeichern = option_eakte
        berechtigungPersonenMove = True
        berechtigungDelete = True
        berechtigungNeu = True
        berechtigungBerechnung = False
        berechtigungSperrungDelete = True
        berechtigungEigenesKWaendern = True
        berechtigungDatenbankKW = False
        berechtigungBV = False
        berechtigungBHTAendern = False
        berechtigungParamEakte = False
        berechtigungEakteSehen = option_eakte
        berechtigungImpExp = True
        berechtigungLizenz = True
        berechtigungUniSS = True
        berechtigungDBPflege = False
        berechtigungRG = True
        berechtigungGuta = option_gutachten
        berechtigungBestandOpen = True
        berechtigungRichttafeln = True

    End Sub
    ''' <summary>
    ''' Only RG stays granted, plus eakte viewing when that option is on. Unlike the other three
    ''' routines it also sets BestandsEntwicklung and Optionen, which the others never touch, so
    ''' those keep their revision values after a later switch to another role.
    ''' </summary>
    Friend Sub revision()
        berechtigungSpeichern = False
        berechtigungEakteSpeichern = False
        berechtigungPersonenMove = False
        berechtigungDelete = False
        berechtigungNeu = False
        berechtigungBerechnung = False
        berechtigungSperrungDelete = False
        berechtigungEigenesKWaendern = False
        berechtigungDatenbankKW = False
        berechtigungBV = False
        berechtigungBHTAendern = False
        berechtigungParamEakte = False
        berechtigungEakteSehen = option_eakte
        berechtigungImpExp = False
        berechtigungLizenz = False
        berechtigungUniSS = False
        berechtigungDBPflege = False
        berechtigungRG = True
        berechtigungGuta = False
        berechtigungBestandOpen = False
        berechtigungRichttafeln = False
        berechtigungBestandsEntwicklung = False
        berechtigungOptionen = False


    End Sub
    ''' <summary>
    ''' extrahiert die lizenz info und prüft für eine bestimmt lizenzeigenschaft ob sie gesetzt ist.
    ''' </summary>
    ''' <param name="lizenzstring">Lizenzstring</param>
    ''' <param name="lizproperty">1=Offen</param>
    Friend Function IsLizenzPropertySet(ByVal lizenzstring As String,
                                        ByVal lizproperty As Integer) As Boolean

        Dim lic As lizenz = New lizenz()
        Cursor.Current = Cursors.WaitCursor

        Try

            ' A missing or empty string returns False before any parsing happens.
            If lizenzstring Is Nothing OrElse lizenzstring.Length = 0 Then Return False

            ' Extraction uses the trimmed string, while CheckLicence below receives the original
            ' untrimmed value.
            lic.extract_lizinfo(lizenzstring.Trim())

            ' A license that fails the product check yields False whatever property was asked for.
            If Not lic.CheckLicence(lizenzstring, productIDBaustein, True) Then
                Return False
            End If

            ' The property index follows the same numbering that ausbauStufe reads, where 1 is
            ' Offen and 2 is the BV or Kommunal grant.
            Return lic.PropertiesAsBool(lizproperty)
        Catch ex As Exception
        End Try

        ' Also reached when extraction or checking throws, since the empty Catch turns every
        ' exception into a False result.
        Return False
    End Function

End Module
