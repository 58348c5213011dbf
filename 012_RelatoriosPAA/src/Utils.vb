' Shared helpers for Telerik reports: reflection-based copying of same-named property values
' between objects, HTML escaping of plain text, filling school header items, wrapping table
' columns and padding pages with a filler section. SetDadosComuns walks the report item tree
' recursively and writes school data from the shared DadosComuns.Escola into leaf items, chosen by
' name. The Column wrapper and SetWhiteSpaceA4 change report definitions in place, so their
' effects carry over to later renders of the same report instance.
Imports System.Runtime.CompilerServices
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Collections.Dictionaries
Imports Telerik.Reporting
Imports Telerik.Reporting.Drawing

Friend Class Utils

  ''' <summary>
  ''' Builds a PlanoTurmaBaseFooter for the given school year and class name, then clears the target
  ''' footer and moves that footer's items and height into it.
  ''' </summary>
  Public Shared Sub setFooterPlanoTurma(footer As PageFooterSection, dados As Classes.Construtor)
    Dim pft = New PlanoTurmaBaseFooter(New PlanoTurmaBaseFooter.Dados With {.AnoLetivo = dados.AnoLetivo, .NomeDaTurma = dados.NomeDaTurma})
    Dim items = pft.pageFooterSection1.Items
    footer.Height = pft.pageFooterSection1.Height
    footer.Items.Clear()
    footer.Items.AddRange(items.ToArray)

  End Sub

  ''' <summary>
  ''' Property names come only from the first element's type. For each element, every readable
  ''' source property with one of those names is copied into a writable destination property of the
  ''' same name. Values that are Nothing are skipped, and so is any value matching a dataToSkip
  ''' entry; for example (GetType(Integer), 0) leaves targets unchanged wherever the source holds
  ''' the Integer 0.
  ''' </summary>
  Public Shared Sub FillPropertiesValues(Of T, TT)(de As T, para As IEnumerable(Of TT), Optional dataToSkip As IEnumerable(Of Tuple(Of Type, Object)) = Nothing)

    ' An empty target sequence ends the call before any reflection work is done.
    If para.Count = 0 Then Exit Sub
    Dim propsDaOrigem = de.GetType().GetProperties().ToDictionary(Function(k) k.Name, Function(v) v)
    Dim propsParaPreencher As IEnumerable(Of String) = para.First.GetType().GetProperties().Select(Function(x) x.Name)

    For Each para_ In para
      For Each prop In propsDaOrigem.Where(Function(x) propsParaPreencher.Contains(x.Key))

        If Not prop.Value.CanRead Then Continue For
        ' Destination properties are resolved per element, so elements of mixed types work, but
        ' only names found on the first element's type are ever considered.
        Dim propDestino = para_.GetType().GetProperties().FirstOrDefault(Function(x) x.Name = prop.Key)
        If propDestino Is Nothing OrElse Not propDestino.CanWrite Then Continue For
        Dim val = prop.Value.GetValue(de, Nothing)
        If val Is Nothing Then Continue For
        If Not (dataToSkip Is Nothing) Then
          Dim tipoDoValor = val.GetType
          ' The match uses exact runtime type identity, so a value of a derived type does not
          ' match an entry for its base type.
          Dim toSkipItem = dataToSkip.FirstOrDefault(Function(x) x.Item1 Is tipoDoValor)
          If Not (toSkipItem Is Nothing) Then
            If Equals(val, toSkipItem.Item2) Then Continue For
          End If
        End If
        propDestino.SetValue(para_, val, Nothing)
      Next
    Next
  End Sub

  ''' <summary>
  ''' Unlike FillPropertiesValues, this copies Nothing values too and has no skip list. SetValue
  ''' throws if a same-named property has an incompatible type.
  ''' </summary>
  Public Shared Sub CopyValues(Of T, TT)(de As T, para As TT)
    Dim propsDaOrigem = de.GetType().GetProperties().ToDictionary(Function(k) k.Name, Function(v) v)
    Dim propsParaPreencher = para.GetType().GetProperties().ToDictionary(Function(k) k.Name, Function(v) v)
    For Each p In propsDaOrigem
      If Not propsParaPreencher.ContainsKey(p.Key) Then Continue For
      If Not p.Value.CanRead Then Continue For
      Dim x = propsParaPreencher.Try(p.Key, Nothing)
      If x Is Nothing Then Continue For
      If Not x.CanWrite Then Continue For
      x.SetValue(para, p.Value.GetValue(de, Nothing), Nothing)
    Next
  End Sub

  ''' <summary>
  ''' Blank input, as judged by NullOrWhiteSpace, returns an empty string.
  ''' </summary>
  Public Shared Function ToHtml(txt As String) As String
    If (txt.NullOrWhiteSpace()) Then Return ""
    Dim substitutions As New List(Of Tuple(Of String, String))
    ' The ampersand must be replaced first: otherwise the "&lt;" produced for "a<b" would become
    ' "&amp;lt;". Only CR+LF pairs become line breaks, and a lone LF is left in place.
    substitutions.Add(Tuple.Create("&", "&amp;"))
    substitutions.Add(Tuple.Create("<", "&lt;"))
    substitutions.Add(Tuple.Create(">", "&gt;"))
    substitutions.Add(Tuple.Create(ControlChars.CrLf, "<br />"))
    For Each item In substitutions
      txt = Replace(txt, item.Item1, item.Item2)
    Next
    Return txt
  End Function

  Public Shared Function ExtractProps(Of T)(obj As T) As Dictionary(Of String, Reflection.PropertyInfo)
    Return obj.GetType().GetProperties().ToDictionary(Function(k) k.Name, Function(v) v)
  End Function

  Public Shared Sub SetDadosComuns(rpt As Report)
    SetDadosComuns(rpt.Items)
  End Sub

  Private Shared Sub SetDadosComuns(items As IEnumerable(Of ReportItemBase))
    For Each item In items
      SetDadosComuns(item)
    Next
  End Sub

  ''' <summary>
  ''' Only leaf items, with no children, are matched by name, and containers recurse into their
  ''' children. DirectCast throws if an item with one of these names is not a TextBox or PictureBox.
  ''' </summary>
  Private Shared Sub SetDadosComuns(item As ReportItemBase)
    If (item.Items.Count = 0) Then

      Select Case item.Name
        Case "txtNomeEscola"
          ToTxt(item).Value = DadosComuns.Escola.Nome
        Case "pbLogoCentral"
          ToPic(item).Value = DadosComuns.Escola.ImagemCentro
        Case "pbLogoEsquerda"
          ToPic(item).Value = DadosComuns.Escola.ImagemEsquerda
        Case "pbLogoDireita"
          ToPic(item).Value = DadosComuns.Escola.ImagemDireita
        Case "txtTelfEscola"
          ToTxt(item).Value = "Telf: {0}".FormatWith(DadosComuns.Escola.Telefone)
        Case "txtMoradaEscola"
          ToTxt(item).Value = DadosComuns.Escola.Morada
        Case "txtFaxEscola"
          ToTxt(item).Value = "Fax: {0}".FormatWith(DadosComuns.Escola.Fax)
        Case "txtEmailEscola"
          ToTxt(item).Value = "Email: {0}".FormatWith(DadosComuns.Escola.Email)
        Case "txtImpresso"
          ' The timestamp is taken when this runs, so it shows the fill time, not the render time.
          ToTxt(item).Value = "Impresso em: {0} - {1}".FormatWith(Now.To_ddmmyyyy_ZeroPadded(), Now.ToShortTimeString())
      End Select
    Else
      SetDadosComuns(item.Items)
    End If
  End Sub

  Private Shared Function ToTxt(item As ReportItemBase) As TextBox
    Return DirectCast(item, TextBox)
  End Function

  Private Shared Function ToPic(item As ReportItemBase) As PictureBox
    Return DirectCast(item, PictureBox)
  End Function

  Public Shared Function GetColumns(table As Table) As List(Of Column)
    Return table.ColumnGroups.Select(Function(x) New Column(x)).ToList
  End Function

  ''' <summary>
  ''' Visible acts on the whole column group, while header text, name and width act on the header
  ''' TextBox. Changes alter the table definition directly.
  ''' </summary>
  Friend Class Column
    Private ReadOnly TableGroup As TableGroup
    Private ReadOnly ReportItem As TextBox

    Public Property HeaderText As String
      Get
        Return ReportItem.Value
      End Get
      Set(value As String)
        ReportItem.Value = value
      End Set
    End Property

    Public Property Name As String
      Get
        Return ReportItem.Name
      End Get
      Set(value As String)
        ReportItem.Name = value
      End Set
    End Property

    Public Property Width As Unit
      Get
        Return ReportItem.Width
      End Get
      Set(value As Unit)
        ReportItem.Width = value
      End Set
    End Property

    Public Property Visible As Boolean
      Get
        Return TableGroup.Visible
      End Get
      Set(value As Boolean)
        TableGroup.Visible = value
      End Set
    End Property

    Friend Sub New(column As TableGroup)
      Me.TableGroup = column
      ' The group's ReportItem must be a TextBox, or the constructor throws.
      ReportItem = DirectCast(column.ReportItem, TextBox)
    End Sub

  End Class

  ''' <summary>
  ''' para esconder os itens das seccoes que se encontram a null
  ''' e fazer o reports caberem na folha
  ''' </summary>
  ''' <param name="toShow">os itens para executar</param>
  ''' <param name="toHide">os itens para esconder- necessário mandar tb porque pode estar true da ultima impressão</param>
  Friend Shared Sub SetWhiteSpaceA4(toShow As IEnumerable(Of ReportSectionBase), toHide As IEnumerable(Of ReportSectionBase), whiteSection As ReportSectionBase)
    ' The filler gets 29.5 cm minus the summed heights of the shown sections. For example, shown
    ' sections of 10 cm and 12 cm leave a 7.5 cm filler. Hidden sections are not counted.
    Dim defaultSizeA4Pixels = New Unit(29.5, UnitType.Cm)
    Dim alturaNecessaria = New Unit(0, UnitType.Cm)
    For Each item In toShow
      item.Visible = True
      alturaNecessaria += item.Height
    Next

    For Each item In toHide
      item.Visible = False
    Next

    whiteSection.Visible = True
    whiteSection.Height = defaultSizeA4Pixels - alturaNecessaria

  End Sub
End Class
