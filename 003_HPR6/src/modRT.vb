''' <summary>
''' Holds the user-set adjustment factors for a decrement table and applies them to a WW object in
''' modifyRT. modifyRT first asks isRtModified whether any factor differs from its neutral value. It
''' then prepares Projektion through openModRT, rescales the qxaa, IX, qxi, qxw, hx and yx columns
''' and rebuilds qxg and qxr from a survivor recursion that starts at age 20. Global settings such
''' as rgRichtTafel and buf_Altersrente_ab steer which branch runs. The plausi functions check
''' textbox input ranges for the factors, and negativeBWraus clears negative entries of a
''' two-dimensional array.
''' </summary>
Module modRT

    Friend rgRTEndeProjektion As Integer
    Friend rgRTStartJahr As Integer

    ''' <summary>
    ''' Multiplicative factors where 1 leaves a column unchanged; rgRTmodyx is an additive age shift
    ''' whose neutral value is 0, which is exactly what isRtModified tests.
    ''' </summary>
    Friend rgRTmodqxaa As Double = 1
    Friend rgRTmodIX As Double = 1
    Friend rgRTmodqxi As Double = 1
    Friend rgRTmodqxr As Double = 1
    Friend rgRTmodqxw As Double = 1
    Friend rgRTmodsx As Double = 1
    Friend rgRTmodhx As Double = 1
    Friend rgRTmodyx As Integer = 0

    ''' <summary>
    ''' Calls Projektion.openProjektion only for Heubeck2005G but sets a 10-year short trend for
    ''' every table; errors are shown instead of thrown, and Finally closes hprhnConn whenever it is
    ''' still open.
    ''' </summary>
    Private Sub openModRT()
        Try
            If rgRichtTafel = "Heubeck2005G" Then Projektion.openProjektion()
            Projektion.anzJahrKurzTrend = 10
        Catch ex As Exception
            MsgBox("Fehler in Zeile 33: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        Finally
            If Not hprhnConn.isClosed Then hprhnConn.CloseConn()
        End Try
    End Sub

    ''' <summary>
    ''' Applies the changes to qx and returns it; buf_geschlecht 0 selects "m" and 1 selects "w" for
    ''' the Projektion lookups, and any other value returns qx unmodified.
    ''' </summary>
    Friend Function modifyRT(qx As WW, buf_geschlecht As Integer, G As Integer) As WW

        Dim flag_qxid, flag_qxr, flag_qxw, mod_gen_invaliden As Boolean
        Dim modi As Double
        Dim gen_modqx1 As Single
        Dim qxir, qxirRund, qxi, qxirMod, qxiMod, gen_korr, gen_qxKorr As Decimal
        ''heubeck 2005
        Dim strGeschlh05 As String
        Dim gen_dx(rgEndRentner), gen_qxR(rgEndRentner), gen_ix(rgEndRentner), gen_sx(rgEndRentner), gen_qx1(rgEndRentner), gen_lx(rgEndRentner), gen_lxi(rgEndRentner) As Single
        Dim gen_qxi(115), gen_qxa(115), gen_qx2(115) As Single
        Dim schalterinit As Integer = 10 '' schalterinit ab 10 Jahren rückwärts und  vorwärts
        Dim strG As String

        Dim flag_qxaa As Boolean = False
        flag_qxid = False
        mod_gen_invaliden = False
        flag_qxw = False

        ' Exits early when modification is off or all factors are neutral, so openModRT and the
        ' screen wait run only when something changes.
        If Not isRtModified() Then Return qx
        openModRT()

        If berechenePersonOnScreen Then frmBestandFunc.globFrmBestand.ScreenWait(True, "modifiziere Richttafel")

        ' Set Gender
        Select Case buf_geschlecht
            Case 0 : strG = "m" : strGeschlh05 = "w"
            Case 1 : strGeschlh05 = "m" : strG = "w"
            Case Else : Return qx
        End Select

        ' Read before any change, so the later qxr scaling can use the ratio of the recomputed qxg
        ' to this original value at the age just before buf_Altersrente_ab.
        Dim oldqxg = qx.qxg(buf_Altersrente_ab - 1)
        ''modifikation sxi und sxa und hx und yx und dann 1. mal durchrechnen  dann qxr korrektur
        If rgRTmodqxaa <> 1 Or rgRTmodIX <> 1 Or rgRTmodqxi <> 1 Then

            For x = 20 To 74

                ' The smaller root of r² - (2 + qxaa - IX)r + 2qxaa = 0 gives independent rates r
                ' and i with qxaa = r(1 - i/2) and IX = i(1 - r/2); for example, qxaa 0.01 and IX
                ' 0.002 give r ≈ 0.01001 and i ≈ 0.00201.
                qxir = 0.5 * (2 + qx.qxaa(x) - qx.IX(x))
                qxir = qxir - Math.Sqrt(qxir ^ 2 - (2 * qx.qxaa(x)))
                qxirRund = Math.Round(qxir, 6)

                ''2. IX modifiz.
                qxi = Math.Round(qx.IX(x) / (1 - (0.5 * qxirRund)), 6)

                ' Each independent rate is scaled by its own factor and then recombined, so
                ' changing one factor also moves the other column; with rgRTmodqxaa 2, the example
                ' gives qxaa ≈ 0.02000 and IX ≈ 0.00199.
                qxirMod = minimum2(qxirRund * rgRTmodqxaa, 1)
                qxiMod = minimum2(qxi * rgRTmodIX, 1)
                qx.qxaa(x) = Math.Round(qxirMod * (1 - 0.5 * qxiMod), 6)
                qx.IX(x) = Math.Round(qxiMod * (1 - (0.5 * qxirMod)), 6)

                qx.qxi(x) *= rgRTmodqxi
                ' From the first age where qxi reaches 1, the flag forces 1 for every later age;
                ' qxaa follows the same rule through flag_qxaa.
                If qx.qxi(x) >= 1 Or flag_qxid Then qx.qxi(x) = 1 : flag_qxid = True
                If qx.IX(x) > 1 Then
                    qx.IX(x) = 1
                ElseIf qx.qxaa(x) >= 1 Or flag_qxaa Then
                    qx.qxaa(x) = 1
                    flag_qxaa = True
                End If
                ' The test runs after the caps, so a rate capped to 1 together with a non-negative
                ' partner raises error 300.
                If qx.qxaa(x) + qx.IX(x) >= 1 Then Err.Raise(300, , "Modifikation der Richttafel nicht akzeptiert")
            Next
        End If ''kopfschäden

        ''9.modifikation im Bereich der aktiven Beschäftigten
        If rgRTmodqxw <> 1 Then
            For x = 20 To 115 '''116 - 20

                ' Heubeck2005G takes the value from Projektion with the factor passed in, while
                ' other tables scale the stored value; reaching 1 at one age sets all later ages
                ' to 1.
                If rgRichtTafel = "Heubeck2005G" Then
                    qx.qxw(x) = Math.Round(Projektion.getFLDQSW(strG, G, x, CSng(rgRTmodqxw)), 6)
                Else
                    qx.qxw(x) = Math.Round(qx.qxw(x) * rgRTmodqxw, 6)
                End If
                If qx.qxw(x) >= 1 Or flag_qxw Then qx.qxw(x) = 1 : flag_qxw = True

            Next
        End If
        ''heiratswahrscheinlichkeiten
        If rgRTmodhx <> 1 Then
            ' hx is scaled and clamped to the range 0 to 1, and unlike the other columns it has no
            ' flag that carries the cap forward.
            For x = 20 To 115 '''116 - 20

                qx.hx(x) *= rgRTmodhx
                If qx.hx(x) > 1 Then
                    qx.hx(x) = 1
                ElseIf qx.hx(x) < 0 Then
                    qx.hx(x) = 0
                End If
            Next

        End If

        ''altersdifferenz

        If rgRTmodyx <> 0 Then
            ' Shifts yx by whole years and clamps it to the table's age range of 20 to 115.
            For x = 20 To 115 '''116 - 20

                qx.yx(x) += rgRTmodyx
                If qx.yx(x) > 115 Then
                    qx.yx(x) = 115
                ElseIf qx.yx(x) < 20 Then
                    qx.yx(x) = 20
                End If
            Next
        End If
        ''maßgebliche Richttafel berechnen und Invalididitäsraten
        ''normal
        gen_qx1(20) = 100000
        ' Both groups start from 100000 at age 20: gen_qx1 loses members by qxaa plus IX, gen_sx
        ' by qxg.
        gen_sx(20) = 100000
        gen_lxi(20) = 100000
        gen_lx(20) = 100000

        flag_qxr = False
        ' The loop writes index x + 1 up to 76, so the arrays sized by rgEndRentner need at least
        ' that bound.
        For x = 20 To 75 '' Gestorbene im Endalter nicht berücksichten,
            '''die immer als am Ende des alten Jahres gestorben gelten
            gen_korr = 0.5 * qx.qxi(x) / (1 - 0.5 * qx.qxi(x)) ''Uebergang zu IXi
            gen_korr = qx.qxi(x) - qx.qxaa(x) - qx.IX(x) * gen_korr

            ''Korrekturfaktor kann August 2002 =>   +/-1 ausmachen
            If gen_sx(x) = 0 Then
                gen_qxKorr = 0
            Else
                ' The correction is weighted by the share gen_qx1/gen_sx; at age 20 both are
                ' 100000, so qxg = qxaa + IX·(qxi/2)/(1 - qxi/2). A result of exactly 0 falls back
                ' to qxr, and once gen_sx is 0, qxg keeps its old value.
                gen_qxKorr = Math.Round(qx.qxi(x) - gen_qx1(x) / gen_sx(x) * gen_korr, 6)
                If gen_qxKorr <> 0 Then
                    qx.qxg(x) = gen_qxKorr
                Else
                    qx.qxg(x) = qx.qxr(x)
                End If
            End If

            ' From the first age where the correction reaches 1, qxg stays 1 for all later ages,
            ' even where gen_sx is 0.
            If gen_qxKorr >= 1 Or flag_qxr Then flag_qxr = True : gen_qxKorr = 1 : qx.qxg(x) = 1

            If qx.qxg(x) > 0 Then
                ' qxr takes a positive recomputed qxg for Heubeck2005G at every age here, but for
                ' other tables only below 55, so ages 55 to 75 keep their qxr.
                If rgRichtTafel = "Heubeck2005G" Then
                    qx.qxr(x) = qx.qxg(x)
                ElseIf x < 55 Then ''G für männer ab 55 mit Richtaffeln modifizieren
                    qx.qxr(x) = qx.qxg(x)
                End If

            End If
            ''korriegieren der Ausscheideordnung LXxG und lx

            gen_sx(x + 1) = Math.Round(gen_sx(x) * (1 - qx.qxg(x)), 1)

            ' Survivors are rounded to one decimal and floored at 0, which keeps the next age's
            ' ratio defined until gen_sx reaches 0.
            gen_qx1(x + 1) = Math.Round(gen_qx1(x) * (1 - qx.qxaa(x) - qx.IX(x)), 1)
            If gen_sx(x + 1) < 0 Then gen_sx(x + 1) = 0
            If gen_qx1(x + 1) < 0 Then gen_qx1(x + 1) = 0

        Next ' x : normal berechnen

        ''Modifikation der Richspez.bzw. Generationentafel Rentnerrichttafel ab alter 55

        gen_modqx1 = 1

        ' Other tables scale qxr from buf_Altersrente_ab by the factor times modi, so the change
        ' the recursion made to qxg also carries into these ages. Heubeck2005G instead starts at
        ' 75 and takes values from Projektion.
        If rgRTmodqxr <> 1 Then

            ''prüfung modifzierte berechnung richtsp bei Altersrente frau ab 55

            modi = qx.qxg(buf_Altersrente_ab - 1) / oldqxg

            Dim start_rgRentner_modi As Integer

            If rgRichtTafel = "Heubeck2005G" Then
                start_rgRentner_modi = 75
            Else
                start_rgRentner_modi = buf_Altersrente_ab
            End If
            For x = start_rgRentner_modi To 114
                If rgRichtTafel = "Heubeck2005G" Then
                    qx.qxr(x) = Math.Round(Projektion.getFLDQSG(strG, G, x, 0, 0, 0, CSng(rgRTmodqxr), 74), 6)
                Else
                    qx.qxr(x) = qx.qxr(x) * rgRTmodqxr * modi
                End If
                ' From the first age where qxr reaches 1, every later age up to 114 is set to 1.
                If qx.qxr(x) >= 1 Or mod_gen_invaliden Then mod_gen_invaliden = True : qx.qxr(x) = 1
            Next
        End If ''end rgRTmodqxr 

        Return qx
    End Function

    ''' <summary>
    ''' Returns False whenever glob_RTModify is off, whatever the factors are; otherwise it returns
    ''' True as soon as one factor differs from its neutral value.
    ''' </summary>
    Friend Function isRtModified() As Boolean
        If Not glob_RTModify Then Return False
        If rgRTmodqxaa <> 1 Then Return True
        If rgRTmodIX <> 1 Then Return True
        If rgRTmodqxi <> 1 Then Return True
        If rgRTmodqxr <> 1 Then Return True
        If rgRTmodqxw <> 1 Then Return True
        If rgRTmodsx <> 1 Then Return True
        If rgRTmodhx <> 1 Then Return True
        If rgRTmodyx <> 0 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Accepts numeric text from -25 to 25 inclusive; on rejection it focuses the textbox and shows
    ''' a message, and conversion errors from CSng are caught and returned as False.
    ''' </summary>
    Function plausiRTModTextSummand(txt As TextBox) As Boolean
        Try
            If Not IsNumeric(txt.Text) Then
                txt.Focus()
                MsgBox("Modifikationswert erwartet", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Return False
            End If
            If CSng(txt.Text) > 25 Then
                txt.Focus()
                MsgBox("Modifikationswert > 25 nicht erlaubt", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Return False
            End If
            If CSng(txt.Text) < -25 Then
                txt.Focus()
                MsgBox("Modifikationswert < -25 nicht erlaubt", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Return False
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same checks as plausiRTModTextSummand with the range 0 to 3 inclusive, so a factor of 0
    ''' passes.
    ''' </summary>
    Function plausiRTModTextFaktoren(txt As TextBox) As Boolean

        Try
            If Not IsNumeric(txt.Text) Then
                txt.Focus()
                MsgBox("Modifikationswert erwartet", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Return False
            End If
            If CSng(txt.Text) > 3 Then

                txt.Focus()
                MsgBox("Modifikationswert > 3 nicht erlaubt", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Return False
            End If
            If CSng(txt.Text) < 0 Then
                txt.Focus()
                MsgBox("Modifikationswert < 0 nicht erlaubt", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Return False
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sets each negative element to 0 in the caller's own array, since arrays are reference types,
    ''' and returns that same array; an empty array comes back unchanged.
    ''' </summary>
    Friend Function negativeBWraus(buf_tw As Double(,)) As Double(,)

        For i = 0 To buf_tw.GetUpperBound(0)

            For j = 0 To buf_tw.GetUpperBound(1)
                If buf_tw(i, j) < 0 Then
                    buf_tw(i, j) = 0
                End If

            Next
        Next i
        Return buf_tw
    End Function

End Module
