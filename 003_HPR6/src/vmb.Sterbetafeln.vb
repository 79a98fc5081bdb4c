' Fills the module-level decrement tables qx (insured person) and QY (partner, opposite sex) for
' ages 20 to rgEndRentner from one of several mortality tables. It also supplies the age,
' minimum-age, substitute-rate and commutation helpers used alongside them. fn_lade_sterbetafeln
' picks the source by table name: DAV 2004 R shifts ages by birth year, the Heubeck generation
' tables pick a birth-year slice, and other names read a table loaded through ladeRichttafel.
' heubtab1998, demotab1998 and dav2004tab are only read here, so their loaders must run first,
' while othertab is loaded by the Case Else itself. getKommBW then turns the filled tables into
' commutation and annuity arrays per age.
Imports System.Math

Partial Module vmb

   ''' <summary>
   ''' Fills qx and QY for ages 20 to rgEndRentner from the table named richtTafel. The insured's
   ''' sex chooses table side j and the partner takes the other side k. When alter_indiv is set, it
   ''' then replaces the partner age yx by own age minus altersdiff and rebuilds the partner
   ''' survivor column ly from QY.qxg.
   ''' </summary>
   Friend Sub fn_lade_sterbetafeln(rtpath As String, richtTafel As String, alter_indiv As Boolean, altersdiff As Double)

      ' lädt die Sterbetafeln

      Static others As String
      Dim t As Integer
      Dim r, alter, alterVT, j, k, m, h As Integer
      Dim geb2x As String
      Dim BegJ As Date

      ' With an age shift active, the birth dates used to pick the generation slice move by
      ' rgAltersVerschiebung years, e.g. a shift of -2 turns a 1960 birth into the 1958 slice; a
      ' spouse value that is not a date is passed on unchanged.
      If glob_AltersVerschiebung AndAlso rgAltersVerschiebung <> 0 Then
         ' die Begjahre der Tafeln müssen auch verschoben werden
         BegJ = DateAdd(DateInterval.Year, rgAltersVerschiebung, buf_gebdat)
         If IsDate(buf_EhegatteGebDat) Then
            geb2x = DateAdd(DateInterval.Year, rgAltersVerschiebung, CDate(buf_EhegatteGebDat))
         Else
            geb2x = buf_EhegatteGebDat
         End If

      Else
         BegJ = buf_gebdat
         geb2x = buf_EhegatteGebDat

      End If

      ' t is the last age filled; every table loop runs from 20 to t.
      t = rgEndRentner
      ' A demo licence always reads the demo table, whatever name was passed.
      If isDemoLizenz = True Then
         richtTafel = "Demorichttafel"
      End If


      ' j is the table side of the insured (0 men, 1 women) and k the other side, used for the
      ' partner table QY.
      If buf_geschlecht = 0 Then ' männlich
         j = 0
         k = 1

      Else
         j = 1
         k = 0

      End If

      ' vorbelegen
      On Error GoTo 0

      ' Below age 20 only yx is set, making the partner the same age as the insured; the rate
      ' columns for these ages are not written here.
      For m = 1 To 19 ' Bis 20 Jahre ist Sterblichkeit 0
         qx.yx(m) = m
         QY.yx(m) = m
      Next

      ' Heubeck, DAV und andere
      Select Case richtTafel


         Case "DAV 2004 R"
            Select Case buf_geschlecht
               Case 0
                  ' r is the age shift looked up by birth year under the key "j" plus the year; a
                  ' year missing from the collection raises an error. The partner gets the
                  ' opposite sex's shift for the spouse's birth year.
                  r = dav2004AVx("j" & buf_gebdat.Year)
                  If IsDate(geb2x) Then
                     alter = dav2004AVy("j" & CDate(geb2x).Year)
                  End If
               Case 1
                  r = dav2004AVy("j" & buf_gebdat.Year)
                  If IsDate(geb2x) Then
                     alter = dav2004AVx("j" & CDate(geb2x).Year)
                  End If
            End Select
            For m = 20 To t
               ' The shifted age is clamped to 0..121, the bounds of dav2004tab, so age 120 with a
               ' shift of +3 reads row 121.
               h = m + r
               If h < 0 Then h = 0
               If h > 121 Then h = 121
               qx.qxaa(m) = dav2004tab(j, h)
               ' DAV 2004 R has one rate per sex, so every decrement column gets it and the
               ' invalidity, partner-age and partner-probability columns are zero.
               qx.IX(m) = 0
               qx.qxi(m) = dav2004tab(j, h)
               qx.qxg(m) = dav2004tab(j, h)
               qx.qxr(m) = dav2004tab(j, h)
               qx.qxw(m) = dav2004tab(j, h)
               qx.yx(m) = 0
               qx.hx(m) = 0

               If IsDate(geb2x) Then
                  h = m + alter
                  If h < 0 Then h = 0
                  If h > 121 Then h = 121
                  QY.qxaa(m) = dav2004tab(k, h)
                  QY.IX(m) = 0
                  QY.qxi(m) = dav2004tab(k, h)
                  QY.qxg(m) = dav2004tab(k, h)
                  QY.qxr(m) = dav2004tab(k, h)
                  QY.qxw(m) = dav2004tab(k, h)
                  QY.yx(m) = 0
                  QY.hx(m) = 0
               Else
                  QY.qxaa(m) = 0
                  QY.IX(m) = 0
                  QY.qxi(m) = 0
                  QY.qxg(m) = 0
                  QY.qxr(m) = 0
                  QY.qxw(m) = 0
                  QY.yx(m) = 0
                  QY.hx(m) = 0
               End If
            Next


         Case "Heubeck2018G"
            ' r is a birth-year index where 0 stands for 1900; birth years beyond
            ' rgRTEndeProjektion are capped there, and labModRtProjektionsEnde records that the
            ' cap was used.
            r = Year(BegJ) - 1900
            If r > rgRTEndeProjektion - 1900 Then
               labModRtProjektionsEnde = True
               r = rgRTEndeProjektion - 1900
            End If
            lade_heubecktafeln2018(Year(BegJ), j)
            ' h = m - 20 is the table row, so age 20 reads row 0; the fourth index picks the
            ' column (0 qxr, 1 qxi, 2 qxaa, 3 IX, 4 hx, 5 yx, 6 qxw, 7 qxg).
            For m = 20 To t
               h = m - 20
               qx.qxaa(m) = heubtab2018(j, r, h, 2)
               qx.IX(m) = heubtab2018(j, r, h, 3)
               qx.qxi(m) = heubtab2018(j, r, h, 1)
               qx.qxg(m) = heubtab2018(j, r, h, 7)
               qx.qxr(m) = heubtab2018(j, r, h, 0)
               qx.qxw(m) = heubtab2018(j, r, h, 6)
               qx.yx(m) = heubtab2018(j, r, h, 5)
               qx.hx(m) = heubtab2018(j, r, h, 4)
            Next

            ' With glob_RTModify the filled table goes through modifyRT with its side and the
            ' insured's birth year, and the result replaces qx.
            If glob_RTModify Then qx = modifyRT(qx, j, buf_gebdat.Year)

            ' Partnertafel
            If alter_indiv Then
               ' Here alter holds the partner's birth-year index, not an age; with alter_indiv it
               ' comes straight from the spouse's birth year.
               alter = Year(CDate(geb2x)) - 1900
            Else
               ' Otherwise the partner's birth year is derived from the age at the valuation day
               ' and the table's partner age: birth 1960, alterVT 60 and yx(60) 57 give 1963,
               ' index 63. Outside ages 20..rgEndRentner the insured's own index r is used.
               alterVT = F_AlterVT(BegJ, rgBerechnungsStichTag)
               If alterVT < 20 Or alterVT > rgEndRentner Then
                  alter = r
               Else
                  alter = Year(BegJ) + (alterVT - qx.yx(alterVT)) - 1900
               End If
            End If
            ' Same cap and lower bound 0 as for r, so the index stays inside the birth-year range
            ' the loader serves.
            If alter > rgRTEndeProjektion - 1900 Then
               labModRtProjektionsEnde = True
               alter = rgRTEndeProjektion - 1900
            End If
            If alter < 0 Then alter = 0
            ' The loader is called again for the partner's side and birth year before the QY loop
            ' reads the same array.
            lade_heubecktafeln2018(1900 + alter, k)
            For m = 20 To t
               h = m - 20
               QY.qxaa(m) = heubtab2018(k, alter, h, 2)
               QY.IX(m) = heubtab2018(k, alter, h, 3)
               QY.qxi(m) = heubtab2018(k, alter, h, 1)
               QY.qxg(m) = heubtab2018(k, alter, h, 7)
               QY.qxr(m) = heubtab2018(k, alter, h, 0)
               QY.qxw(m) = heubtab2018(k, alter, h, 6)
               QY.yx(m) = heubtab2018(k, alter, h, 5)
               QY.hx(m) = heubtab2018(k, alter, h, 4)
            Next

            If glob_RTModify Then QY = modifyRT(QY, k, 1900 + alter)



         Case "Heubeck2005G"
            ' Same scheme as Heubeck2018G, but index 0 stands for 1887, and column 0 feeds both
            ' qxg and qxr.
            r = Year(BegJ) - 1887
            If r > rgRTEndeProjektion - 1887 Then
               labModRtProjektionsEnde = True
               r = rgRTEndeProjektion - 1887
            End If
            lade_heubecktafeln2005(Year(BegJ), j)
            For m = 20 To t
               h = m - 20
               qx.qxaa(m) = heubtab2005(j, r, h, 2)
               qx.IX(m) = heubtab2005(j, r, h, 3)
               qx.qxi(m) = heubtab2005(j, r, h, 1)
               qx.qxg(m) = heubtab2005(j, r, h, 0)
               qx.qxr(m) = heubtab2005(j, r, h, 0)
               qx.qxw(m) = heubtab2005(j, r, h, 6)
               qx.yx(m) = heubtab2005(j, r, h, 5)
               qx.hx(m) = heubtab2005(j, r, h, 4)
            Next

            If glob_RTModify Then qx = modifyRT(qx, j, buf_gebdat.Year)

            ' Partnertafel
            If alter_indiv Then
               alter = Year(CDate(geb2x)) - 1887
            Else
               alterVT = F_AlterVT(BegJ, rgBerechnungsStichTag)
               If alterVT < 20 Or alterVT > rgEndRentner Then
                  alter = r
               Else
                  alter = Year(BegJ) + (alterVT - qx.yx(alterVT)) - 1887
               End If
            End If
            If alter > rgRTEndeProjektion - 1887 Then
               labModRtProjektionsEnde = True
               alter = rgRTEndeProjektion - 1887
            End If
            If alter < 0 Then alter = 0
            lade_heubecktafeln2005(1887 + alter, k)
            For m = 20 To t
               h = m - 20
               QY.qxaa(m) = heubtab2005(k, alter, h, 2)
               QY.IX(m) = heubtab2005(k, alter, h, 3)
               QY.qxi(m) = heubtab2005(k, alter, h, 1)
               QY.qxg(m) = heubtab2005(k, alter, h, 0)
               QY.qxr(m) = heubtab2005(k, alter, h, 0)
               QY.qxw(m) = heubtab2005(k, alter, h, 6)
               QY.yx(m) = heubtab2005(k, alter, h, 5)
               QY.hx(m) = heubtab2005(k, alter, h, 4)
            Next

            If glob_RTModify Then QY = modifyRT(QY, k, 1887 + alter)


         Case "Heubeck1998" ' nicht mehr zu benutzen
            ' Heubeck1998 and the demo table have no birth-year dimension, so both sides read row
            ' m - 20 of the array loaded beforehand by lade_heubecktafeln1998.
            For m = 20 To t
               h = m - 20
               qx.qxaa(m) = heubtab1998(j, h, 2)
               qx.IX(m) = heubtab1998(j, h, 3)
               qx.qxi(m) = heubtab1998(j, h, 1)
               qx.qxg(m) = heubtab1998(j, h, 0)
               qx.qxr(m) = heubtab1998(j, h, 0)
               qx.qxw(m) = heubtab1998(j, h, 6)
               qx.yx(m) = heubtab1998(j, h, 5)
               qx.hx(m) = heubtab1998(j, h, 4)
               QY.qxaa(m) = heubtab1998(k, h, 2)
               QY.IX(m) = heubtab1998(k, h, 3)
               QY.qxi(m) = heubtab1998(k, h, 1)
               QY.qxg(m) = heubtab1998(k, h, 0)
               QY.qxr(m) = heubtab1998(k, h, 0)
               QY.qxw(m) = heubtab1998(k, h, 6)
               QY.yx(m) = heubtab1998(k, h, 5)
               QY.hx(m) = heubtab1998(k, h, 4)
            Next
         Case "Demorichttafel"
            For m = 20 To t
               h = m - 20
               qx.qxaa(m) = demotab1998(j, h, 2)
               qx.IX(m) = demotab1998(j, h, 3)
               qx.qxi(m) = demotab1998(j, h, 1)
               qx.qxg(m) = demotab1998(j, h, 0)
               qx.qxr(m) = demotab1998(j, h, 0)
               qx.qxw(m) = demotab1998(j, h, 6)
               qx.yx(m) = demotab1998(j, h, 5)
               qx.hx(m) = demotab1998(j, h, 4)
               QY.qxaa(m) = demotab1998(k, h, 2)
               QY.IX(m) = demotab1998(k, h, 3)
               QY.qxi(m) = demotab1998(k, h, 1)
               QY.qxg(m) = demotab1998(k, h, 0)
               QY.qxr(m) = demotab1998(k, h, 0)
               QY.qxw(m) = demotab1998(k, h, 6)
               QY.yx(m) = demotab1998(k, h, 5)
               QY.hx(m) = demotab1998(k, h, 4)
            Next

         Case Else
            ' die Sterbetafeln vom Format Ropa werden eingelesen.
            '       Wenn die Tafel nicht bereits geladen war, ordnet das Laden die Tafel neu
            If richtTafel <> others Then
               others = richtTafel
               lade_othertafeln(richtTafel)
            End If
            ' Same column layout as the 1998 tables: 0 feeds qxg and qxr, 1 qxi, 2 qxaa, 3 IX, 4
            ' hx, 5 yx, 6 qxw.
            For m = 20 To t
               h = m - 20
               qx.qxaa(m) = othertab(j, h, 2)
               qx.IX(m) = othertab(j, h, 3)
               qx.qxi(m) = othertab(j, h, 1)
               qx.qxg(m) = othertab(j, h, 0)
               qx.qxr(m) = othertab(j, h, 0)
               qx.qxw(m) = othertab(j, h, 6)
               qx.yx(m) = othertab(j, h, 5)
               qx.hx(m) = othertab(j, h, 4)
               QY.qxaa(m) = othertab(k, h, 2)
               QY.IX(m) = othertab(k, h, 3)
               QY.qxi(m) = othertab(k, h, 1)
               QY.qxg(m) = othertab(k, h, 0)
               QY.qxr(m) = othertab(k, h, 0)
               QY.qxw(m) = othertab(k, h, 6)
               QY.yx(m) = othertab(k, h, 5)
               QY.hx(m) = othertab(k, h, 4)
            Next

      End Select


      ' For an individual partner the table's partner age is overwritten with m - altersdiff
      ' clamped to 20..t, e.g. m 65 and altersdiff 3 give 62, and hx is set to 1 for every age.
      If alter_indiv Then
         For m = 20 To t
            qx.yx(m) = maximum(20, minimum2(m - altersdiff, t))
            qx.hx(m) = 1
         Next
         ' ly is the partner's survivor column: 1 up to age 20, then multiplied by 1 - QY.qxg each
         ' year, so ly(20) 1 and qxg(21) 0.01 give ly(21) 0.99. Past rgEndRentner the rate at
         ' rgEndRentner is reused up to index 200.
         For m = 0 To 200
            If m <= 20 Then ly(m) = 1
            If m > 20 And m <= rgEndRentner Then ly(m) = ly(m - 1) * (1 - (QY.qxg(m)))
            If m > rgEndRentner Then ly(m) = ly(m - 1) * (1 - (QY.qxg(rgEndRentner)))
         Next
      End If

   End Sub
   ''' <summary>
   ''' Cuts a to b decimals with Int, which rounds down: 1.239 with b 2 gives 1.23, and -1.231 gives
   ''' -1.24.
   ''' </summary>
   Private Function abschneiden(a As Double, b As Integer) As Double
      Return Int(a * 10 ^ b) / 10 ^ b
   End Function

   ''' <summary>
   ''' Returns the age that counts for the calculation, from birth date avon, end date abis and
   ''' promise date zusdat; the basis buf_FBegGrundlage picks which reference day and which minimum
   ''' apply.
   ''' </summary>
   Friend Function f_AlterZU(avon As String, abis As String, zusdat As String, min_alter As Double) As Double

      ' ACHTUNG: avon, abis und zusdat sind als TEXT, nicht als DAT definiert

      ' unterschiedliche Berechnung des maßgeblichen Alters bei ZU alt und neu

      Dim j As Integer ' Bilanzmonat
      Dim resdat As String ' Rech_Stichtag , zum Stichtag als Text
      Dim resdax1 As Date, RechstichtagX2 As Date
      Dim alterH25, alter_jub, alterd As Double

      ' j is the month after buf_bilmonnum; values above BeginAktiv are reduced by BeginAktiv
      ' before use as the month.
      j = buf_bilmonnum + 1
      If j > BeginAktiv Then j -= BeginAktiv
      ' Both branches build "01.MM.yyyy" with a two-digit month, a German-style text whose
      ' conversion to Date follows the current culture.
      If j > 9 Then
         resdax1 = "01." & Format(j, "00") & "." & Year(abis)  ' Rech_Stichtag als Datum
         RechstichtagX2 = "01." & Format(j, "00") & "." & Year(CDate(zusdat))  '  Datum des Zusagetages , aber im Jahre des Rechnungsstichtags
      Else
         resdax1 = "01.0" & Format(j, "0") & "." & Year(abis)  ' Rech_Stichtag als Datum
         RechstichtagX2 = "01.0" & Format(j, "0") & "." & Year(CDate(zusdat))  '  Datum des Zusagetages , aber im Jahre des Rechnungsstichtags
      End If
      ' Moving back a year when the date lies after abis makes resdax1 the last such first of
      ' month on or before abis; RechstichtagX2 is handled the same way against zusdat.
      If DateDiff("d", abis, resdax1) > 0 Then resdax1 = DateAdd("yyyy", -1, resdax1) ' Ist der resdax1 größer als abis (Verrenter), wird er um 1 Jahr verringert
      ' Wenn RechstichtagX2 größer als ZUsDat ist, dann wird 1 Jahr abgezogen.
      If DateDiff("d", zusdat, RechstichtagX2) > 0 Then RechstichtagX2 = DateAdd("yyyy", -1, RechstichtagX2)

      ' For the jubilee calculation the age at resdax1 is used, never below 1.
      If berechnung = baustein.jubi Then  ' JubiTaRe
         ' wird der Aufruf aus JubiTaRe getätigt?
         alterd = f_Alter(CDate(avon), CStr(resdax1), "O")
         If alterd < 1 Then
            f_AlterZU = 1
         Else
            f_AlterZU = alterd
         End If
      Else
         Select Case buf_FBegGrundlage
            ' Wenn Aufruf durch ZUTaRe
            Case "EStG", "individuell"
               ' kein Alter auf Sterbetafel

               resdat = DateAdd("m", 6, resdax1)
               ' The age is taken at resdax1 and six months later; while the later age is under
               ' min_alter both rise by whole years. E.g. 20 and 21 with min_alter 23 become 22
               ' and 23, and the result is max(23, 22) = 23.
               alter_jub = f_Alter(CDate(avon), CStr(resdax1), "O")
               alterH25 = f_Alter(CDate(avon), resdat, "O")
               If alterH25 < min_alter Then
                  Do Until alterH25 >= min_alter
                     alterH25 += 1
                     alter_jub += 1
                  Loop
               End If

               f_AlterZU = maximum(min_alter, alter_jub)

            ' "Eintritt" uses the age at resdax1, at least 1.
            Case "Eintritt"
               alterd = f_Alter(CDate(avon), CStr(resdax1), "O")
               If alterd < 1 Then
                  f_AlterZU = 1
               Else
                  f_AlterZU = alterd
               End If

            ' "Zusage" measures the age at the reference day in the year of the promise,
            ' RechstichtagX2, at least 1.
            Case "Zusage"
               alterd = f_Alter(CDate(avon), CStr(RechstichtagX2), "O")
               If alterd < 1 Then
                  f_AlterZU = 1
               Else
                  f_AlterZU = alterd
               End If

            ' Other bases follow the same rule as "EStG" and "individuell".
            Case Else
               resdat = DateAdd("m", 6, resdax1)
               alter_jub = f_Alter(CDate(avon), CStr(resdax1), "O")
               alterH25 = f_Alter(CDate(avon), resdat, "O")
               If alterH25 < min_alter Then
                  Do Until alterH25 >= min_alter
                     alterH25 += 1
                     alter_jub += 1
                  Loop
               End If

               f_AlterZU = maximum(min_alter, alter_jub)

         End Select

      End If

   End Function

   ''' <summary>
   ''' Same age rule as f_AlterZU, but the month is the one after rgBerechnungsStichTag and the
   ''' dates come from DateSerial instead of text. With no Case Else, any other basis returns 0.
   ''' </summary>
   Private Function f_AlterZUx(avon As String, abis As String, zusdat As String, min_alter As Double) As Double

      ' ACHTUNG: avon, abis und zusdat sind als TEXT, nicht als DAT definiert

      ' unterschiedliche Berechnung des maßgeblichen Alters bei ZU alt und neu

      Dim resdat As String ' Rech_Stichtag , zum Stichtag als Text
      Dim RechstichtagX2 As Date
      Dim d As Date ' Rechnungsstichtag aber im Jahre des Bilanzstichtags
      Dim alter_jub, alterH25, alterd As Double
      Dim z As DateTime = DateAdd(DateInterval.Month, 1, rgBerechnungsStichTag)
      ' A valuation day in the last month of a year gives m = 1, since adding a month rolls into
      ' January.
      Dim m As Integer = z.Month

      ' DateSerial takes the year of abis, so d is the first of month m in that year before the
      ' one-year step back below.
      d = DateSerial(Year(abis), m, 1) ' Rech_Stichtag als Datum (Format BBB), analog rgBerechnungsStichTag, ohne Tag  
      RechstichtagX2 = DateSerial(Year(zusdat), m, 1)
      If DateDiff("d", abis, d) > 0 Then d = DateAdd("yyyy", -1, d) ' Ist d größer als abis (Verrenter), wird er um 1 Jahr verringert
      If DateDiff("d", zusdat, RechstichtagX2) > 0 Then RechstichtagX2 = DateAdd("yyyy", -1, RechstichtagX2)
      ' Wenn RechstichtagX2 größer als ZUsDat ist, dann wird 1 Jahr abgezogen.

      If berechnung = baustein.jubi Then ' JubiTaRe
         ' wird der Aufruf aus JubiTaRe getätigt?
         alterd = f_Alter(CDate(avon), CStr(d), "O")
         If alterd < 1 Then
            f_AlterZUx = 1
         Else
            f_AlterZUx = alterd
         End If
      Else ' Wenn Aufruf durch ZUTaRe
         Select Case buf_FBegGrundlage
            ' kein Alter auf Sterbetafel

            Case "EStG", "individuell"
               resdat = DateAdd("m", 6, d)
               alter_jub = f_Alter(CDate(avon), CStr(d), "O")
               alterH25 = f_Alter(CDate(avon), resdat, "O")
               If alterH25 < min_alter Then
                  Do Until alterH25 >= min_alter
                     alterH25 += 1
                     alter_jub += 1
                  Loop
               End If
               f_AlterZUx = maximum(min_alter, alter_jub)

            Case "Eintritt"
               alterd = f_Alter(CDate(avon), CStr(d), "O")
               If alterd < 1 Then
                  f_AlterZUx = 1
               Else
                  f_AlterZUx = alterd
               End If

            Case "Zusage"
               alterd = f_Alter(CDate(avon), CStr(RechstichtagX2), "O")
               If alterd < 1 Then
                  f_AlterZUx = 1
               Else
                  f_AlterZUx = alterd
               End If


         End Select

      End If

   End Function

   ''' <summary>
   ''' Returns 30, 28, 27 or 23 according to the first of three cutoff days, checked in order, that
   ''' the promise date is not after; DateDiff with "y" counts days, so 0 or more means on or before
   ''' the cutoff. An individual basis with a positive buf_FBegAlter overrides the result.
   ''' </summary>
   Friend Function F_XMin(zusdat As String) As Double

      ' xmin, die Mindestgrenze für die obere Altersgrenze der ZU 

      If DateDiff("y", zusdat, "31.12.2000") >= 0 Then
         F_XMin = 30
      ElseIf DateDiff("y", zusdat, "31.12.2008") >= 0 Then
         F_XMin = 28
      ElseIf DateDiff("y", zusdat, "31.12.2017") >= 0 Then
         F_XMin = 27
      Else
         F_XMin = 23
      End If
      If buf_FBegGrundlage = "individuell" AndAlso buf_FBegAlter > 0 Then F_XMin = buf_FBegAlter
   End Function

   ''' <summary>
   ''' Computes (1 + Zins) / (1 + sigma) - 1, e.g. Zins 0.06 and sigma 0.02 give about 0.0392; sigma
   ''' 0 returns Zins unchanged.
   ''' </summary>
   Friend Function fn_ersatzzins(Zins As Single, sigma As Double) As Double

      ' der Ersatzzins (ggf. vierteljährlich) wird ermittelt

      fn_ersatzzins = (1 + Zins) / (1 + sigma) - 1

   End Function
   ''' <summary>
   ''' Fills d and a for ages BeginAktiv to rgEndRentner from the V_ functions, each returning an
   ''' array indexed by age. dxg and dxa use rechnungsZins, the others ersatzZins, and abgek goes
   ''' only to V_axiS. The ayw loop reads qx.yx, so the tables must be loaded first.
   ''' </summary>
   Private Sub getKommBW(rechnungsZins As Single, ersatzZins As Double, abgek As Boolean)

      ' berechnet die Kommutations Barwerte X

      Dim rx() As Double
      Dim m, alterspa As Integer

      ' dxr
      rx = V_Dxr(ersatzZins)
      For m = BeginAktiv To rgEndRentner ' alle Altersjahre
         d.Dxr(m) = rx(m)
      Next

      ' ayw
      ' für Heubeck2005G und Heubeck2018G besonderer Rechenablauf wg. versicherungsmath Abschlag nach File a_sitz
      ' wird in Unterroutine berechnet
      Select Case rgRichtTafel
         ' For the two Heubeck generation tables ayw is built age by age:
         ' evtl_lade_partnertafel(m) runs before F_ayw, which gets the partner age qx.yx(m) plus
         ' 1.
         Case "Heubeck2005G", "Heubeck2018G" ' besonderer Ablauf, wg. versicherungsmath Abschlag
            glob_ptab_initial = True
            For m = BeginAktiv To rgEndRentner
               alterspa = qx.yx(m)
               evtl_lade_partnertafel(m)
               a.ayw(m) = F_ayw(alterspa + 1, ersatzZins)
            Next
            glob_ptab_initial = True
         Case Else ' bisheriger, allgemeiner Ablauf
            ' rx is reused for each array, so each copy loop must finish before the next V_ call
            ' replaces it.
            rx = V_ayw(ersatzZins)
            For m = BeginAktiv To rgEndRentner
               a.ayw(m) = rx(m)
            Next
      End Select

      ' dxg
      rx = V_Dxg(rechnungsZins)
      For m = BeginAktiv To rgEndRentner
         d.dxg(m) = rx(m)
      Next

      ' dxa
      rx = V_Dxa(rechnungsZins)
      For m = BeginAktiv To rgEndRentner
         d.dxa(m) = rx(m)
      Next

      ' dxi
      rx = V_Dxi(ersatzZins)
      For m = BeginAktiv To rgEndRentner
         d.Dxi(m) = rx(m)
      Next

      'axzi
      rx = V_axzi(ersatzZins)
      For m = BeginAktiv To rgEndRentner
         a.axzi(m) = rx(m)
      Next

      'axr
      rx = V_axr(ersatzZins)
      For m = BeginAktiv To rgEndRentner
         a.axr(m) = rx(m)
      Next

      'axiw
      rx = V_axiw(ersatzZins)
      For m = BeginAktiv To rgEndRentner
         a.axiw(m) = rx(m)
      Next

      'axiS
      rx = V_axiS(ersatzZins, abgek)
      For m = BeginAktiv To rgEndRentner
         a.axiS(m) = rx(m)
      Next

   End Sub

   ''' <summary>
   ''' Reads a mortality table of the Richttafel format (table of the same name behind conn, one
   ''' row per age "Jahr" with the x columns for men and the y columns for women) into
   ''' tab(sex, age - 20, column) for ages 20 to 120. Columns: 0 qxg, 1 qxi, 2 qxaa, 3 ix, 4 hx,
   ''' 5 yx, 6 qxw, as fn_lade_sterbetafeln reads them.
   ''' </summary>
   Private Sub ladeRichttafel(ByVal richtTafel As String, ByVal conn As clsConn, ByRef tab(,,) As Double)
      ' Column names per sex: the x names fill tab side 0 and the y names side 1, in the column
      ' order fn_lade_sterbetafeln reads.
      Dim spalten()() As String = {New String() {"qxg", "qxi", "qxaa", "ix", "hx", "yx", "qxw"},
                                   New String() {"qyg", "qyi", "qyaa", "iy", "hy", "xy", "qyw"}}
      ' Spaces become underscores and a closing bracket is doubled, so the name stays one
      ' bracketed identifier in the query.
      Dim tabName As String = richtTafel.Replace(" ", "_")
      Dim mds As New clsMultiDS("Select * from [" & tabName.Replace("]", "]]") & "]", tabName, conn, False, Nothing, False)
      ' ReDim replaces whatever the caller's array held; ages without a row stay 0.
      ReDim tab(1, 100, 6)
      For Each dr As DataRow In mds.DataTable(tabName).Rows
         ' Rows with "Jahr" below 20 or above 120 are skipped; a NULL cell reads as 0.
         Dim h As Integer = CInt(dr("Jahr")) - 20
         If h < 0 OrElse h > 100 Then Continue For
         For g As Integer = 0 To 1
            For c As Integer = 0 To 6
               tab(g, h, c) = If(IsDBNull(dr(spalten(g)(c))), 0, CDbl(dr(spalten(g)(c))))
            Next
         Next
      Next
   End Sub

   ''' <summary>
   ''' Loads the standard table "Heubeck1998" of hprhn into heubtab1998 and any other name (the demo
   ''' table) into demotab1998.
   ''' </summary>
   Friend Sub lade_heubecktafeln1998(ByVal richtTafel As String)
      ' Any name other than "Heubeck1998" goes into demotab1998.
      If richtTafel = "Heubeck1998" Then
         ladeRichttafel(richtTafel, hprhnConn, heubtab1998)
      Else
         ladeRichttafel(richtTafel, hprhnConn, demotab1998)
      End If
   End Sub

   ''' <summary>
   ''' Loads an individual mortality table of hpr5db2 into othertab.
   ''' </summary>
   Friend Sub lade_othertafeln(ByVal richtTafel As String)
      ' Read into a Double array first, then copied into othertab through CSng, so values are
      ' narrowed to Single.
      Dim tab(,,) As Double = Nothing
      ladeRichttafel(richtTafel, hpr5db2Conn, tab)
      ReDim othertab(1, 100, 6)
      For g As Integer = 0 To 1
         For h As Integer = 0 To 100
            For c As Integer = 0 To 6
               othertab(g, h, c) = CSng(tab(g, h, c))
            Next
         Next
      Next
   End Sub

   ''' <summary>
   ''' DAV 2004 R from hprhn: the rates of table DAV2004R (x = age 0 to 121, qx men, qy women) into
   ''' dav2004tab, and the age shift per birth year of table DAV2004RAV (Jahr, AVx, AVy) into
   ''' dav2004AVx and dav2004AVy under the key "j" and the year.
   ''' </summary>
   Friend Sub ladeDAV2004()
      ' Both tables are fetched into one clsMultiDS.
      Dim mds As New clsMultiDS("Select * from DAV2004R", "DAV2004R", hprhnConn, False, Nothing, False)
      mds.Add("Select * from DAV2004RAV", "DAV2004RAV", False, Nothing, False)
      ' The row index is the age 0..121, matching the clamp in fn_lade_sterbetafeln; ages outside
      ' it are skipped and NULL becomes 0.
      ReDim dav2004tab(1, 121)
      For Each dr As DataRow In mds.DataTable("DAV2004R").Rows
         Dim alter As Integer = CInt(dr("x"))
         If alter < 0 OrElse alter > 121 Then Continue For
         dav2004tab(0, alter) = If(IsDBNull(dr("qx")), 0, CSng(dr("qx")))
         dav2004tab(1, alter) = If(IsDBNull(dr("qy")), 0, CSng(dr("qy")))
      Next
      ' Fresh collections drop earlier entries; Collection.Add raises an error on a key already
      ' present, so each "Jahr" may appear only once.
      dav2004AVx = New Collection
      dav2004AVy = New Collection
      For Each dr As DataRow In mds.DataTable("DAV2004RAV").Rows
         dav2004AVx.Add(CInt(dr("AVx")), "j" & dr("Jahr"))
         dav2004AVy.Add(CInt(dr("AVy")), "j" & dr("Jahr"))
      Next
   End Sub

End Module
