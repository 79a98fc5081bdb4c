' Builds commutation values for one person's valuation and prepares the module state before each
' calculation. initVMBWhileStarting sizes the shared decrement and commutation arrays from the
' last pensioner age. The F_D helpers copy one decrement column from qx or QY into a local table,
' run V_lx from a radix of 100000 and, except in fn_Dxyrw, V_Dx with the given rate, then read the
' entry for age X. initBerechnungPerson resets the per-person result fields, loads the mortality
' tables, decides on fluctuation and checks start dates, reporting failures through buf_sd_status,
' buf_sd_fehler and a Nothing return. get_Xo derives the starting age from the birth date, the
' entry or credited date and the commitment date.
Imports HPR6

Partial Module vmb
	
	''' <summary>
	''' Returns zero beyond the last pensioner age. Otherwise it builds a survivor column from
	''' QY.qxr alone, with the second decrement and qxy all zero. It multiplies d.Dxr(X) and
	''' qx.qxr(X) by the mean of the survivors at ages Y and Y+1, by fn_ay1_2w and by vi(ersatzzins)
	''' to the power 0.5, then scales by f_i_sigma_t. For example, ld(Y)=80000 and ld(Y+1)=78000
	''' give a mean of 79000.
	''' </summary>
	Friend Function fn_Dxyrw(X As Integer, Y As Integer, ersatzzins As Double, f_i_sigma_t As Double) As Double
		Dim qxr(rgEndRentner), Lxr(rgEndRentner) As Double
		Dim i As Integer
		Dim qxy(rgEndRentner) As Single
		Dim ld() As Double

		If Y > rgEndRentner Then
			fn_Dxyrw = 0
		Else

			' Only ages from 12 upward are filled; lower indices stay zero, matching the start age
			' 12 passed to V_lx.
			For i = 12 To rgEndRentner
				qxr(i) = QY.qxr(i)
				Lxr(i) = 0
				qxy(i) = 0
			Next
			ld = V_lx(rgEndRentner, 12, rgEndRentner, qxr, Lxr, 100000, qxy)
			' At the last age there is no following survivor count, so zero takes its place and
			' the mean becomes half of ld(Y).
			If Y = rgEndRentner Then
				fn_Dxyrw = d.Dxr(X) * qx.qxr(X) * 0.5 * (ld(Y) + 0) * fn_ay1_2w(X, Y, ersatzzins, f_i_sigma_t) * vi(ersatzzins) ^ 0.5 * f_i_sigma_t
			Else
				fn_Dxyrw = d.Dxr(X) * qx.qxr(X) * 0.5 * (ld(Y) + ld(Y + 1)) * fn_ay1_2w(X, Y, ersatzzins, f_i_sigma_t) * vi(ersatzzins) ^ 0.5 * f_i_sigma_t
			End If
		End If
	End Function
	
	''' <summary>
	''' Commutation value for the qxg decrement alone, up to getEndAktiv(). Entries of the local
	''' columns beyond that age stay zero, and V_lx and V_Dx are given getEndAktiv() as their last
	''' age.
	''' </summary>
	Private Function F_Dxg(X As Integer, Zins As Single) As Double
		Dim ld(rgEndRentner) As Double
		Dim i As Integer
		Dim qxg(rgEndRentner) As Double
		Dim sx(rgEndRentner) As Single
		Dim lxDx() As Double
		For i = 12 To getEndAktiv()
			qxg(i) = qx.qxg(i)
			ld(i) = 0
			sx(i) = 0
		Next
		lxDx = V_lx(rgEndRentner, 12, getEndAktiv(), qxg, ld, 100000, sx)
		lxDx = V_Dx(rgEndRentner, 12, getEndAktiv(), lxDx, Zins)
		F_Dxg = lxDx(X)
	End Function

    ''' <summary>
    ''' An endaktiv greater than zero overrides getEndAktiv() as the last age; zero or a negative
    ''' value falls back to getEndAktiv().
    ''' </summary>
    Friend Function F_Dxa(X As Integer, Zins As Single, Optional endaktiv As Integer = 0) As Double
        Dim qxr(rgEndRentner) As Double
        ' This local QY hides the module-level QY inside this function; it carries qx.IX as the
        ' second decrement column.
        Dim QY(rgEndRentner) As Double
        Dim Lxr As Double()
        Dim i As Integer
        Dim end_aktiv As Integer
        Dim lxDx() As Double

        If endaktiv > 0 Then
            end_aktiv = endaktiv
        Else
            end_aktiv = getEndAktiv()
        End If

        For i = 12 To end_aktiv
            qxr(i) = qx.qxaa(i)
            QY(i) = qx.IX(i)
        Next
        ' fluktuation.s is passed where the other helpers pass an all-zero column.
        Lxr = V_lx(rgEndRentner, 12, end_aktiv, qxr, QY, 100000, fluktuation.s)
        lxDx = V_Dx(rgEndRentner, 12, end_aktiv, Lxr, Zins)
        F_Dxa = lxDx(X)
    End Function
	
	''' <summary>
	''' Same steps as F_Dxg, but taken from QY.qxw over the full range up to rgEndRentner.
	''' </summary>
	Private Function F_Dyw(X As Integer, Zins As Single) As Double
		Dim ld(rgEndRentner) As Double
		Dim i As Integer
		Dim qxw(rgEndRentner) As Double
		Dim sx(rgEndRentner) As Single
		Dim lxDx() As Double
		For i = 12 To rgEndRentner
			qxw(i) = QY.qxw(i)
			ld(i) = 0
			sx(i) = 0
		Next
		lxDx = V_lx(rgEndRentner, 12, rgEndRentner, qxw, ld, 100000, sx)
		lxDx = V_Dx(rgEndRentner, 12, rgEndRentner, lxDx, Zins)
		F_Dyw = lxDx(X)
	End Function
	
	''' <summary>
	''' ReDim without Preserve discards old contents, so calling this again clears every table it
	''' sizes.
	''' </summary>
	Friend Sub initVMBWhileStarting(pEndRentner As Integer, fluktuation As String)

		' Raised by one so that each array's upper bound is one past the last pensioner age; the
		' parameter is passed by value, so the caller's variable is unchanged.
		pEndRentner = pEndRentner + 1

		ReDim buf_tws(pEndRentner)
		ReDim d.dxg(pEndRentner)
		ReDim d.Dxr(pEndRentner)
		ReDim qx.yx(pEndRentner)

		ReDim a.ayw(pEndRentner)
		ReDim d.dxa(pEndRentner)

		ReDim d.Dxi(pEndRentner)


		' The string parameter named fluktuation hides HPR6.fluktuation, hence the qualified name.
		' The Dach and Orig arrays exist only for the Heubeck method.
		If HPR6.fluktuation.rgMitFluktuation = "nach Heubeck" Then
			ReDim d.dxgDach(pEndRentner)
			ReDim d.dxrDach(pEndRentner)
			ReDim a.aywDach(pEndRentner)
			ReDim d.dxaDach(pEndRentner)
			ReDim d.dxiDach(pEndRentner)


			ReDim d.dxgOrig(pEndRentner)
			ReDim d.dxrOrig(pEndRentner)

			ReDim a.aywOrig(pEndRentner)
			ReDim d.dxaOrig(pEndRentner)
			ReDim d.dxiOrig(pEndRentner)
		End If


		ReDim a.axzi(pEndRentner)
		ReDim a.axr(pEndRentner)
		ReDim a.axiw(pEndRentner)
		ReDim a.axiS(pEndRentner)

		ReDim qx.yx(pEndRentner)
		ReDim QY.yx(pEndRentner)


		ReDim qx.qxaa(pEndRentner)
		ReDim qx.IX(pEndRentner)
		ReDim qx.qxi(pEndRentner)
		ReDim qx.qxg(pEndRentner)
		ReDim qx.qxr(pEndRentner)
		ReDim qx.qxw(pEndRentner)
		ReDim qx.yx(pEndRentner)
		ReDim qx.hx(pEndRentner)

		If HPR6.fluktuation.rgMitFluktuation = "nach Heubeck" Then
			' These Heubeck arrays get a fixed upper bound of 70, independent of pEndRentner.
			ReDim qx.IXDach(70)
			ReDim qx.qxaaDach(70)
			ReDim qx.IxOrig(70)
			ReDim qx.qxaaOrig(70)
		End If

		ReDim QY.qxaa(pEndRentner)
		ReDim QY.IX(pEndRentner)
		ReDim QY.qxi(pEndRentner)
		ReDim QY.qxg(pEndRentner)
		ReDim QY.qxr(pEndRentner)
		ReDim QY.qxw(pEndRentner)
		ReDim QY.yx(pEndRentner)
		ReDim QY.hx(pEndRentner)


		ReDim qx.qxaa(pEndRentner)
		ReDim qx.IX(pEndRentner)
		ReDim qx.qxi(pEndRentner)
		ReDim qx.qxg(pEndRentner)
		ReDim qx.qxr(pEndRentner)
		ReDim qx.qxw(pEndRentner)
		ReDim qx.yx(pEndRentner)
		ReDim qx.hx(pEndRentner)

		ReDim QY.qxaa(pEndRentner)
		ReDim QY.IX(pEndRentner)
		ReDim QY.qxi(pEndRentner)
		ReDim QY.qxg(pEndRentner)
		ReDim QY.qxr(pEndRentner)
		ReDim QY.qxw(pEndRentner)
		ReDim QY.yx(pEndRentner)
		ReDim QY.hx(pEndRentner)

	End Sub

	''' <summary>
	''' Returns the same buf_tw array it receives, with row 0 filled in place. On failure it returns
	''' Nothing after setting buf_sd_status to Fehler plus a message, so callers must check for
	''' Nothing. Each stage has its own Try so that the message names the failing stage.
	''' </summary>
	Friend Function initBerechnungPerson(rtpath As String, buf_tw(,) As Double) As Double(,)
		Dim diff_gebdat As Integer
		Dim singleyear As Boolean
		Dim i As Integer
		singleyear = False
		Try
            glob_z = 0
            buf_Bemerk = ""
			
			'===================================================================================================================
			'80007116
			'===================================================================================================================
			'Die Berechnung der Barwerte erfolgt zu 100 % für Beamte.
			'So ist dann auch sichergestellt, das für Beamte die Barwerte höher oder gleich hoch wie folgende Beträge sind:
			'      1. Die Urzeitversorgung zum Stichtag
			'      2. Der Barwert auf Basis des letzten Bruttogehaltes aus der Aktivenrechnung
			
			'Ansonsten hatten wir oftmals das Problem, dass die Beamtenbarwerte minimal niedriger waren, als der o.g. Betrag.
			'===================================================================================================================
			If IsDate(buf_EhegatteGebDat) Then
				' A valid spouse birth date switches on the joint-life case. diff_gebdat is the
				' person's age minus the spouse's: ages 62 and 59 give 3, and the value is
				' negative when the spouse is older.
				singleyear = True
				If opt_vtalter = True Then
					diff_gebdat = F_AlterVT(buf_gebdat, rgBerechnungsStichTag) - F_AlterVT(CDate(buf_EhegatteGebDat), rgBerechnungsStichTag)
				Else
					'22.08.2022 - floor ist fehlerbehaftet für negative Werte
					'Bei der Altersberechnung für die Ehefrau kann ein negatives Alter entstehen.
					'Es muss auf runden umgestellt werden
					diff_gebdat = runden(f_Alter(buf_gebdat, CStr(rgBerechnungsStichTag), "G") - f_Alter(CDate(buf_EhegatteGebDat), CStr(rgBerechnungsStichTag), "G"), 0)
				End If
			Else
				singleyear = False
				diff_gebdat = 0
			End If
			' Stored globally for the routines that read them later.
			glob_Indxy = singleyear
			glob_Diff_x_y = diff_gebdat
			
			buf_sd_status = "OK"
			buf_sd_fehler = ""
			
			lab_BE_x0 = 0
			lab_BE_altxm = 0
			lab_BE_gesamt = 0
			lab_tw_folgejahr = 0
			lab_BE_kopraemie = 0
			lab_BE_bw65 = 0
			lab_BE_bw652 = 0
			'nur als Beamter
			
			lab_BE_gesamt2 = 0
			
			lab_BE_kfaktor1 = 0
			lab_BE_jgehalt = 0
			lab_Unverfallbar = ""
			lab_Unverfallbargrund = ""
			lab_BE_jgehalt = 0
			beihilfe.lab_Bh_BW_gesamt = 0
			beihilfe.lab_Bh_TW = 0
			beihilfe.lab_Bh_Ko = 0
			beihilfe.lab_tw_bhfolgejahr = 0
			lab_tw_folgejahr = 0
			lab_BE_KTZ = 0
			' Requires buf_tws, sized in initVMBWhileStarting, to have an upper bound of at least
			' 116. Row 0 of buf_tw gets age i plus glob_DD, cut to two decimals. buf_tws(i) is the
			' reference date shifted by i - xmg years; for example, xmg 40 and i 45 give a date
			' five years later.
			For i = 0 To 116
				buf_tw(0, i) = abschneiden(i + glob_DD,  2)
				buf_tws(i) = DateAdd("yyyy", i - xmg,  rgBerechnungsStichTag)
			Next
			
			lab_ATZBarwert = 0
			lab_ATZBarwertFJ = 0
			lab_ATZAufstck = 0
			lab_ATZEinmalAufw = 0
			lab_ATZErfRckStd = 0
			labBwfE = 0
			labBwfL = 0
			labTWJub = 0
			labTWJubFJ = 0
			labModRtProjektionsEnde = False
		Catch ex As Exception
			buf_sd_status = "Fehler"
			buf_sd_fehler = "Fehler 4645"
			Return Nothing
		End Try
		
		Try
			' The tables are loaded with singleyear and diff_gebdat, so this must follow the
			' age-difference step.
			Call fn_lade_sterbetafeln(rtpath, rgRichtTafel, singleyear,  diff_gebdat)
		Catch ex As Exception
			buf_sd_status = "Fehler"
			buf_sd_fehler = "Fehler beim Laden der Sterbetafel." & ex.Message
			Return Nothing
		End Try

		Try

			' Fluctuation applies only to active members. Heubeck fluctuation is refused for
			' Beamtenversorgung, and any unknown method name turns it off.
			Select Case fluktuation.rgMitFluktuation
				Case "Keine"
					useFluktuation = False

				Case "Linear"
					If buf_sd_dv = "Aktive(r)" Then
						useFluktuation = True
					Else
						useFluktuation = False
					End If

				Case "nach Heubeck"

					If buf_sd_dv = "Aktive(r)" Then
						Select Case buf_sd_versregel
							Case "Beamtenversorgung"
								buf_sd_status = "Fehler"
								buf_sd_fehler = "Fluktuation nach Heubeck wird für Beamtenrecht nicht unterstützt"
								Return Nothing
							Case Else
								useFluktuation = True
						End Select
					Else
						useFluktuation = False
					End If

				Case Else
					useFluktuation = False
			End Select

			' For non-linear fluctuation, F_FlukDachwerte must return True or the calculation
			' stops; the linear case needs no extra preparation here.
			If useFluktuation Then
				If vmf.useLinearFluktuation Then
				Else
					If fluktuation.F_FlukDachwerte() Then
					Else
						buf_sd_status = "Fehler"
						buf_sd_fehler = "Fehler beim Ermitteln der Fluktuationswerte"
						Return Nothing
					End If
				End If
			End If
		Catch ex As Exception
			buf_sd_status = "Fehler"
			buf_sd_fehler = "Fehler beim Ermitteln der Fluktuationswerte"
			Return Nothing
		End Try
		
		
		' These fields are reset outside the Try blocks, so this happens only after all earlier
		' checks have passed.
		vma.bufkGRVJahre = 0
		
		labGRVBBG = 0
		labGRVGD = 0
		labGRVRentenwert = 0
		labGehaltsTrendFaktor65 = 0
		labGehaltsTrendStart = 0
		labPrognose65 = 0
		labMindesVersorgung = ""
		
		'10.08.2020
		If vma.isBarwertVerfahren Then
			
			Select Case buf_sd_dv
				Case "Aktive(r)", "ehem. Aktive(r)"
					
					Select Case rgPUCBewertung
						
						' These methods start from the entry date and the next two from the
						' commitment date; a missing or invalid date aborts the calculation.
						Case PUC.degressiv, PUC.TORLALIN, PUC.CSCEintritt
							
							'09.12.2020 - jetzt nicht mehr dynamisch
							If Not IsDate(buf_eintritt) Then
								buf_sd_status = "Fehler"
								buf_sd_fehler = "Eintrittsdatum unbekannt"
								Return Nothing
							Else
								startDatDegressiv = CDate(buf_eintritt)
							End If

						Case PUC.degressivAbZusage, PUC.CSCZusage
							
							'09.12.2020 - jetzt nicht mehr dynamisch, sondern das Zusagedatum wird benutzt
							If Not IsDate(buf_sd_zusdat) Then
								buf_sd_status = "Fehler"
								buf_sd_fehler = "Zusagedatum unbekannt"
								Return Nothing
							Else
								startDatDegressiv = CDate(buf_sd_zusdat)
							End If

						Case Else
							'nichts tun
					End Select


				Case Else
					
			End Select
			
		End If
		
		labEhAktKZ = 0
		
		Return buf_tw
	End Function
	
	''' <summary>
	''' Starting age for the present value, computed by f_AlterZU from the birth date, a start date,
	''' and the commitment date with its minimum age F_XMin.
	''' </summary>
	Friend Function get_Xo() As Double
		'12.08.2020 - Anrechnungsbeginn, wenn abweichend von Eintrittsdatum als potentieller Startwert des BW
		Dim buf_potenEintritt As String
		
		If buf_sd_versregel = "Beamtenversorgung" Then
			
			buf_potenEintritt = buf_eintritt
			
			' A credited start date replaces the entry date only when it is a valid date lying
			' strictly before entry. DateDiff counts the days from buf_anrbeg to buf_eintritt, so
			' a credited start 30 days earlier gives 30 and is used, while zero or a negative
			' result keeps the entry date.
			If rgDominanzAnrechnung Then
				If IsDate(buf_anrbeg) Then
					'eine Anrechnungszeit im Datenbestand
					If DateDiff("d", buf_anrbeg, buf_eintritt) > 0 Then
						'20180619 Änderung : falls das Datum der Anrechnung nach dem Eintrittsdatum liegt, hier dennoch mit dem Eintrittsdatum arbeiten
						buf_potenEintritt = buf_anrbeg
					Else '20180619 hinzugekommen
						'mit Eintrittsdatum arbeiten
					End If
				Else
					'keine Anrechnungzzeit, also im Grunde auch mit Eintrittsdatum arbeiten
				End If
				
				get_Xo = f_AlterZU(CStr(buf_gebdat), buf_potenEintritt, buf_sd_zusdat, F_XMin(buf_sd_zusdat))
				
			Else
				'War vorher so 
				get_Xo = f_AlterZU(CStr(buf_gebdat), buf_eintritt, buf_sd_zusdat, F_XMin(buf_sd_zusdat))
			End If
			
		Else
			get_Xo = f_AlterZU(CStr(buf_gebdat), buf_eintritt, buf_sd_zusdat, F_XMin(buf_sd_zusdat))
		End If

		
	End Function
	
End Module
