''' <summary>
''' Three overloads of isDatenCacheChanged, one each for TabPage, GroupBox and Panel, report whether
''' a container's values differ from a data cache on FrmBestandNewLook, and each delegates the
''' comparison to PrAllg.isDatenCacheChanged. The cache depends on the selected tab: the Mandant and
''' PersonenDaten tabs use datenCacheMP, and every other tab uses datenCache2. A cache that is
''' Nothing yields False.
''' </summary>
Module FormHelper

  Function isDatenCacheChanged(ByVal pnl As TabPage) As Boolean
    ' Exit Function returns the Boolean default False, so without berechtigungSpeichern no change
    ' is ever reported.
    If Not berechtigungSpeichern Then Exit Function
    Dim cache As Collection
    Select Case FrmBestandNewLook.tbcRG.SelectedTab.Name
      Case FrmBestandNewLook.tabMandant.Name, FrmBestandNewLook.tabPersonenDaten.Name
        cache = FrmBestandNewLook.datenCacheMP
      Case Else
        cache = FrmBestandNewLook.datenCache2
    End Select

    If cache Is Nothing Then Return False

    Return PrAllg.isDatenCacheChanged(pnl, cache)
  End Function

  Function isDatenCacheChanged(ByVal pnl As GroupBox) As Boolean
    If Not berechtigungSpeichern Then Exit Function
    Dim cache As Collection
    Select Case FrmBestandNewLook.tbcRG.SelectedTab.Name
      Case FrmBestandNewLook.tabMandant.Name, FrmBestandNewLook.tabPersonenDaten.Name
        cache = FrmBestandNewLook.datenCacheMP
      Case Else
        cache = FrmBestandNewLook.datenCache2
    End Select

    If cache Is Nothing Then Return False

    Return PrAllg.isDatenCacheChanged(pnl, cache)
  End Function

  Function isDatenCacheChanged(ByVal pnl As Panel) As Boolean
    If Not berechtigungSpeichern Then Exit Function
    Dim cache As Collection
    Select Case FrmBestandNewLook.tbcRG.SelectedTab.Name
      Case FrmBestandNewLook.tabMandant.Name, FrmBestandNewLook.tabPersonenDaten.Name
        cache = FrmBestandNewLook.datenCacheMP
      Case Else
        cache = FrmBestandNewLook.datenCache2
    End Select

    If cache Is Nothing Then Return False

    Return PrAllg.isDatenCacheChanged(pnl, cache)
  End Function
End Module
