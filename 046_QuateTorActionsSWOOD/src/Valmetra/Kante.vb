' Models the four edges of a panel for the edge-banding field of the export. The Kanten
' constructor creates the edges F, L, B and R. It gives each one a start corner, an end corner and
' an output letter, all of which depend on the viewing side. It then reads each edge's banding
' data from the child row whose type id equals the edge's ZeilenTypId. ReadKantenInfo fills the
' edge's KanteInfo with material, thickness, an end-corner shape suffix and corner processing
' codes, and uses GetKanteEcke to normalise the panel's corner values. Once all four edges are
' read, the constructor links them into a closed ring through DavorKante and DanachKante, which
' GetKanten follows to inspect the neighbouring edge.
Imports QuateTor.Actions.SWOOD.ERP

Namespace Valmetra
Partial Public Class ValmetraPost
  ''' <summary>
  ''' Holds the edge set of one panel. The constructor always creates and links all four edges, so
  ''' F, L, B, R and their neighbour links are set once construction finishes.
  ''' </summary>
  Private Class Kanten

    ''' <summary>
    ''' The viewing side decides the corner direction, the output letters and the ring order of the
    ''' edges. GetKanten chooses Oben only for the Beläge options v=TOP and h=BOTTOM.
    ''' </summary>
    Public Enum Ansicht
      Unten
      Oben
    End Enum

    ''' <summary>
    ''' Each edge is read before the ring links are set. This order works because ReadKantenInfo
    ''' touches only the edge passed to it and never its neighbours.
    ''' </summary>
    Sub New(ByVal mdpcList As List(Of StdXml.MetaDataParentChild),
            ByVal mdpc As StdXml.MetaDataParentChild,
            ByVal eckbearbeitung As Dictionary(Of String, String),
            ByVal untenoben As Ansicht,
            ByVal kanteVorBelag As String,
            ByVal materialParameter As IXmlParameter,
            ByVal rowtype As StdXml.XmlType,
            ByVal erp As StdXmlValmetra)
      ' The letters l, u, r, o are the edge codes written to the file. Each letter must stay
      ' unique per set, because GetValmetraKante picks the first edge whose code matches.
      If untenoben = Ansicht.Unten Then
        ' In the Unten view the edges run VR→VL→HL→HR→VR, starting with F, so each edge's Ende is
        ' the next edge's Anfang. F gets letter l, L gets u, B gets r and R gets o.
        Me.F = New Kante With {.ZeilenTypId = "F", .Anfang = Kante.KantenEckeEnum.VR, .Ende = Kante.KantenEckeEnum.VL}
        Me.F.Valmetra.Kante = "l"
        Me.ReadKantenInfo(mdpcList, mdpc, eckbearbeitung, untenoben, kanteVorBelag, materialParameter, rowtype, Me.F, erp)

        Me.L = New Kante With {.ZeilenTypId = "L", .Anfang = Kante.KantenEckeEnum.VL, .Ende = Kante.KantenEckeEnum.HL}
        Me.L.Valmetra.Kante = "u"
        Me.ReadKantenInfo(mdpcList, mdpc, eckbearbeitung, untenoben, kanteVorBelag, materialParameter, rowtype, Me.L, erp)

        Me.B = New Kante With {.ZeilenTypId = "B", .Anfang = Kante.KantenEckeEnum.HL, .Ende = Kante.KantenEckeEnum.HR}
        Me.B.Valmetra.Kante = "r"
        Me.ReadKantenInfo(mdpcList, mdpc, eckbearbeitung, untenoben, kanteVorBelag, materialParameter, rowtype, Me.B, erp)

        Me.R = New Kante With {.ZeilenTypId = "R", .Anfang = Kante.KantenEckeEnum.HR, .Ende = Kante.KantenEckeEnum.VR}
        Me.R.Valmetra.Kante = "o"
        Me.ReadKantenInfo(mdpcList, mdpc, eckbearbeitung, untenoben, kanteVorBelag, materialParameter, rowtype, Me.R, erp)

        ' The ring follows the corner chain: DanachKante is the edge that starts where this one
        ' ends. For example, F ends at VL, where L begins, so F.DanachKante is L.
        Me.F.DavorKante = Me.R
        Me.F.DanachKante = Me.L
        Me.L.DavorKante = Me.F
        Me.L.DanachKante = Me.B
        Me.B.DavorKante = Me.L
        Me.B.DanachKante = Me.R
        Me.R.DavorKante = Me.B
        Me.R.DanachKante = Me.F
      Else
        ' Oben mirrors the direction: B runs HR→HL, L runs HL→VL, F runs VL→VR and R runs VR→HR.
        ' The letters move so that B gets l and F gets r, while L keeps u and R keeps o.
        Me.B = New Kante With {.ZeilenTypId = "B", .Anfang = Kante.KantenEckeEnum.HR, .Ende = Kante.KantenEckeEnum.HL}
        Me.B.Valmetra.Kante = "l"
        Me.ReadKantenInfo(mdpcList, mdpc, eckbearbeitung, untenoben, kanteVorBelag, materialParameter, rowtype, Me.B, erp)

        Me.L = New Kante With {.ZeilenTypId = "L", .Anfang = Kante.KantenEckeEnum.HL, .Ende = Kante.KantenEckeEnum.VL}
        Me.L.Valmetra.Kante = "u"
        Me.ReadKantenInfo(mdpcList, mdpc, eckbearbeitung, untenoben, kanteVorBelag, materialParameter, rowtype, Me.L, erp)

        Me.F = New Kante With {.ZeilenTypId = "F", .Anfang = Kante.KantenEckeEnum.VL, .Ende = Kante.KantenEckeEnum.VR}
        Me.F.Valmetra.Kante = "r"
        Me.ReadKantenInfo(mdpcList, mdpc, eckbearbeitung, untenoben, kanteVorBelag, materialParameter, rowtype, Me.F, erp)

        Me.R = New Kante With {.ZeilenTypId = "R", .Anfang = Kante.KantenEckeEnum.VR, .Ende = Kante.KantenEckeEnum.HR}
        Me.R.Valmetra.Kante = "o"
        Me.ReadKantenInfo(mdpcList, mdpc, eckbearbeitung, untenoben, kanteVorBelag, materialParameter, rowtype, Me.R, erp)

        ' The ring again follows the corners: F ends at VR, where R begins, so F.DanachKante is R
        ' and the order is F, R, B, L.
        Me.F.DavorKante = Me.L
        Me.F.DanachKante = Me.R
        Me.L.DavorKante = Me.B
        Me.L.DanachKante = Me.F
        Me.B.DavorKante = Me.R
        Me.B.DanachKante = Me.L
        Me.R.DavorKante = Me.F
        Me.R.DanachKante = Me.B
      End If
    End Sub

    Public ReadOnly Property F As Kante
    Public ReadOnly Property B As Kante
    Public ReadOnly Property R As Kante
    Public ReadOnly Property L As Kante

    ''' <summary>
    ''' Select Case tests the cases in the order F, B, R, L and returns the first edge whose letter
    ''' equals the argument. Any other string, including an empty one, gives Nothing, which
    ''' GetKanten skips.
    ''' </summary>
    Public Function GetValmetraKante(ByVal valmetraKante As String) As Kante
      Select Case valmetraKante
        Case Me.F.Valmetra.Kante
          Return Me.F
        Case Me.B.Valmetra.Kante
          Return Me.B
        Case Me.R.Valmetra.Kante
          Return Me.R
        Case Me.L.Valmetra.Kante
          Return Me.L
      End Select
      Return Nothing
    End Function

    ''' <summary>
    ''' Fills zielKante.Valmetra in place. The caller passes the same panel row, list and corner
    ''' dictionary for all four edges; only zielKante changes.
    ''' </summary>
    Private Sub ReadKantenInfo(ByVal mdpcList As List(Of StdXml.MetaDataParentChild),
            ByVal mdpc As StdXml.MetaDataParentChild,
            ByVal eckbearbeitung As Dictionary(Of String, String),
            ByVal untenoben As Ansicht,
            ByVal kanteVorBelag As String,
            ByVal materialParameter As IXmlParameter,
            ByVal rowtype As StdXml.XmlType,
            ByVal zielKante As Kante,
            ByVal erp As StdXmlValmetra)
      Dim info = zielKante.Valmetra
      info.KantenauspraegungEnde = String.Empty
      ' The edge type is set before any early exit, so a missing edge still carries A or U.
      ' GetKanten uses this when it writes a placeholder edge in its place.
      info.Kantentyp = If(kanteVorBelag = "1", "A", "U")
      ' Looks for child rows of the Beläge row type whose type id is this edge's F, L, B or R;
      ' only the first match is used.
      Dim belagChildMdpc = StdPost.GetChildRows(mdpcList, mdpc, New StdXml.XmlType(rowtype.Zeilentyp) With {.ZeilentypId = zielKante.ZeilenTypId}, erp, True).FirstOrDefault()
      ' With no child row, or with an empty material, Exists stays False and the material,
      ' thickness and corner fields stay empty.
      If IsNothing(belagChildMdpc) Then Exit Sub
      info.Mat = belagChildMdpc(materialParameter, "")
      If String.IsNullOrEmpty(info.Mat) Then Exit Sub

      info.Exists = True
      ' Thickness is stored with a leading slash, e.g. 2 becomes "/2", so it can follow the
      ' material directly in the output. An empty thickness stays empty and adds nothing.
      info.Dicke = belagChildMdpc(erp.MetaData.FertigDicke, "")
      If Not String.IsNullOrEmpty(info.Dicke) Then
        info.Dicke = "/" & info.Dicke
      End If
      ' The two views map corner codes to suffixes differently and read the processing fields of
      ' the child row crosswise. Unten takes the end processing from KantenbearbeitungAnfang and
      ' the start processing from KantenbearbeitungEnde; Oben does the reverse.
      If untenoben = Ansicht.Unten Then
        Dim eckeEnde = Me.GetKanteEcke(mdpc, zielKante.Ende, erp)
        ' A mitre at the end corner (GetKanteEcke returns G1 for a stored 5) gives the suffix :AG
        ' or :UG and the dictionary entry "Gehrung", bypassing the code table below.
        If eckeEnde Like "*G1*" Then
          info.KantenauspraegungEnde = String.Format(":{0}G", info.Kantentyp)
          If Not eckbearbeitung Is Nothing AndAlso eckbearbeitung.ContainsKey("Gehrung") Then info.EckbearbeitungEnde = eckbearbeitung("Gehrung")
        Else
          ' Unten table: 0 and 1 add no suffix, 2 and 3 add K, 4 adds L, and only 2 also sets
          ' KanteLbeiDummy. Example: edge F ends at VL and VL is stored as 1; GetKanteEcke swaps
          ' it to 2, so with kanteVorBelag not 1 the suffix is :UK and KanteLbeiDummy becomes
          ' True.
          Select Case True
            Case eckeEnde = "0", eckeEnde Like "1*"
            Case eckeEnde Like "2*"
              info.KanteLbeiDummy = True
              info.KantenauspraegungEnde = String.Format(":{0}K", info.Kantentyp)
            Case eckeEnde Like "3*"
              info.KantenauspraegungEnde = String.Format(":{0}K", info.Kantentyp)
            Case eckeEnde Like "4*"
              info.KantenauspraegungEnde = String.Format(":{0}L", info.Kantentyp)
          End Select
          ' The processing code is the corner dictionary entry for the child row's processing
          ' value. A value that is not a key leaves EckbearbeitungEnde empty.
          If Not eckbearbeitung Is Nothing AndAlso eckbearbeitung.ContainsKey(belagChildMdpc(erp.MetaData.KantenbearbeitungAnfang, "")) Then info.EckbearbeitungEnde = eckbearbeitung(belagChildMdpc(erp.MetaData.KantenbearbeitungAnfang, ""))
        End If

        ' A mitre at the start corner sets the start processing to the Gehrung entry and ends the
        ' method before the processing field is consulted.
        If Me.GetKanteEcke(mdpc, zielKante.Anfang, erp) Like "*G1*" Then
          If Not eckbearbeitung Is Nothing AndAlso eckbearbeitung.ContainsKey("Gehrung") Then info.EckbearbeitungAnfang = eckbearbeitung("Gehrung")
          Exit Sub
        End If

        If Not eckbearbeitung Is Nothing AndAlso eckbearbeitung.ContainsKey(belagChildMdpc(erp.MetaData.KantenbearbeitungEnde, "")) Then
          info.EckbearbeitungAnfang = eckbearbeitung(belagChildMdpc(erp.MetaData.KantenbearbeitungEnde, ""))
          Exit Sub
        End If
      Else
        ' Oben handles a mitre at the end corner exactly as Unten does.
        Dim eckeEnde = Me.GetKanteEcke(mdpc, zielKante.Ende, erp)
        If eckeEnde Like "*G1*" Then
          info.KantenauspraegungEnde = String.Format(":{0}G", info.Kantentyp)
          If Not eckbearbeitung Is Nothing AndAlso eckbearbeitung.ContainsKey("Gehrung") Then info.EckbearbeitungEnde = eckbearbeitung("Gehrung")
        Else
          ' Oben table: 0 and 2 add no suffix, 1 and 4 add K, 3 adds L, and only 1 sets
          ' KanteLbeiDummy. Example: edge F ends at VR and VR is stored as 3, which passes through
          ' unchanged and gives :UL.
          Select Case True
            Case eckeEnde = "0"
            Case eckeEnde Like "1*"
              info.KanteLbeiDummy = True
              info.KantenauspraegungEnde = String.Format(":{0}K", info.Kantentyp)
            Case eckeEnde Like "2*"
            Case eckeEnde Like "3*"
              info.KantenauspraegungEnde = String.Format(":{0}L", info.Kantentyp)
            Case eckeEnde Like "4*"
              info.KantenauspraegungEnde = String.Format(":{0}K", info.Kantentyp)
          End Select

          ' Unlike Unten, Oben reads the end processing from KantenbearbeitungEnde, and only when
          ' the end corner is not a mitre.
          If Not eckbearbeitung Is Nothing AndAlso eckbearbeitung.ContainsKey(belagChildMdpc(erp.MetaData.KantenbearbeitungEnde, "")) Then
            info.EckbearbeitungEnde = eckbearbeitung(belagChildMdpc(erp.MetaData.KantenbearbeitungEnde, ""))
          End If
        End If

        ' A mitre at the start corner again takes precedence over the start processing field.
        If Me.GetKanteEcke(mdpc, zielKante.Anfang, erp) Like "*G1*" Then
          If Not eckbearbeitung Is Nothing AndAlso eckbearbeitung.ContainsKey("Gehrung") Then info.EckbearbeitungAnfang = eckbearbeitung("Gehrung")
          Exit Sub
        End If

        If Not eckbearbeitung Is Nothing AndAlso eckbearbeitung.ContainsKey(belagChildMdpc(erp.MetaData.KantenbearbeitungAnfang, "")) Then info.EckbearbeitungAnfang = eckbearbeitung(belagChildMdpc(erp.MetaData.KantenbearbeitungAnfang, ""))

      End If
    End Sub

    ''' <summary>
    ''' Reads the panel row's raw value for the given corner and returns it as a code string. A
    ''' stored 5 always becomes G1. Any value outside 0 to 5, including an empty one, is returned as
    ''' read, so the Like tests in ReadKantenInfo see it unchanged.
    ''' </summary>
    Private Function GetKanteEcke(mdpc As StdXml.MetaDataParentChild, kanteEcke As Kante.KantenEckeEnum, erp As StdXmlValmetra) As String
      Dim retVal = String.Empty
      Select Case kanteEcke
        Case Kante.KantenEckeEnum.VL
          retVal = mdpc(erp.MetaData.KantenEckeVL, "")
          ' For VL and HR the codes 1 and 2 are swapped, as are 3 and 4, e.g. a stored 3 returns
          ' 4. VR and HL keep 1 to 4 as stored.
          Select Case retVal
            Case "0"
              retVal = "0"

            Case "1"
              retVal = "2"

            Case "2"
              retVal = "1"

            Case "3"
              retVal = "4"

            Case "4"
              retVal = "3"

            Case "5"
              retVal = "G1"

          End Select
        Case Kante.KantenEckeEnum.VR
          retVal = mdpc(erp.MetaData.KantenEckeVR, "")
          Select Case retVal
            Case "0"
              retVal = "0"
            Case "1"
              retVal = "1"
            Case "2"
              retVal = "2"
            Case "3"
              retVal = "3"
            Case "4"
              retVal = "4"
            Case "5"
              retVal = "G1"
          End Select
        Case Kante.KantenEckeEnum.HL
          retVal = mdpc(erp.MetaData.KantenEckeHL, "")
          Select Case retVal
            Case "0"
              retVal = "0"
            Case "1"
              retVal = "1"
            Case "2"
              retVal = "2"
            Case "3"
              retVal = "3"
            Case "4"
              retVal = "4"
            Case "5"
              retVal = "G1"
          End Select
        Case Kante.KantenEckeEnum.HR
          retVal = mdpc(erp.MetaData.KantenEckeHR, "")
          Select Case retVal
            Case "0"
              retVal = "0"

            Case "1"
              retVal = "2"

            Case "2"
              retVal = "1"

            Case "3"
              retVal = "4"

            Case "4"
              retVal = "3"

            Case "5"
              retVal = "G1"

          End Select
      End Select
      Return retVal
    End Function
  End Class

  ''' <summary>
  ''' One edge: its row type id, the corners it runs between, its neighbours in the ring and the
  ''' banding data read for it.
  ''' </summary>
  Private Class Kante
    Public Enum KantenEckeEnum
      VL = 82
      VR = 83
      HL = 84
      HR = 85
    End Enum

    Public Property ZeilenTypId As String
    Public Property Anfang As KantenEckeEnum
    Public Property Ende As KantenEckeEnum
    Public Property DanachKante As Kante
    Public Property DavorKante As Kante
    ''' <summary>
    ''' Each Kante creates its own KanteInfo when constructed, and Kanten writes into it through
    ''' this read-only reference.
    ''' </summary>
    Public ReadOnly Property Valmetra As New KanteInfo()
  End Class

  ''' <summary>
  ''' Banding data of one edge. Every string starts empty and Exists starts False, so any field
  ''' ReadKantenInfo never reaches adds nothing when GetKanten formats it.
  ''' </summary>
  Private Class KanteInfo
    Public Sub New()
      Me.Kante = String.Empty
      Me.KanteLbeiDummy = False
      Me.Exists = False
      Me.Mat = String.Empty
      Me.Dicke = String.Empty
      Me.Kantentyp = String.Empty
      Me.KantenauspraegungEnde = String.Empty
      Me.EckbearbeitungEnde = String.Empty
      Me.EckbearbeitungAnfang = String.Empty
    End Sub

    Public Property Kante As String
    Public Property KanteLbeiDummy As Boolean
    Public Property Exists As Boolean
    Public Property Mat As String
    Public Property Dicke As String
    Public Property Kantentyp As String
    Public Property KantenauspraegungEnde As String
    Public Property EckbearbeitungEnde As String
    Public Property EckbearbeitungAnfang As String
  End Class

End Class
End Namespace
