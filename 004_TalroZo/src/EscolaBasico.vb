Imports <xmlns:xsi="http://www.w3.org/2001/XMLSchema-instance">

''' <summary>
''' The school frame of the MISI student file (GeraFicheiro): the extraction block and the root that
''' holds, in the order GeraFicheiro hands them, the extraction, the students, the classes and the
''' pre-school groups. Rests on GeraFicheiro's calls (their argument names and order); the root carries
''' the school code, year and moment it is given as attributes.
''' </summary>
Public Module EscolaBasico

    ''' <summary>
    ''' The date of the extraction and the person responsible for it; an empty telephone or fax is
    ''' written nil, as the staff file writes an absent contact.
    ''' </summary>
    Function Extracao(Data As Date, NomeResp As String, EmailResp As String, TelefResp As String, FaxResp As String, Software As String) As XElement
        Dim xTelefone As XElement = <Telefone xsi:nil="true"></Telefone>
        Dim xFax As XElement = <Fax xsi:nil="true"></Fax>
        If Trim(TelefResp) <> "" Then xTelefone = <Telefone><%= Trim(TelefResp) %></Telefone>
        If Trim(FaxResp) <> "" Then xFax = <Fax><%= Trim(FaxResp) %></Fax>

        Return <Extracao>
                   <Data><%= UtilXml.FormataData(Data) %></Data>
                   <Responsavel>
                       <Nome><%= NomeResp %></Nome>
                       <Email><%= EmailResp %></Email>
                       <%= xTelefone %>
                       <%= xFax %>
                   </Responsavel>
                   <Software><%= Software %></Software>
               </Extracao>
    End Function

    Function Root(CodigoEscola As String, AnoLectivo As String, Momento As Integer, Escola As XElement, Alunos As List(Of XElement), Turmas As List(Of XElement), PreEscolar As List(Of XElement)) As XElement
        Return <Agrupamento Codigo=<%= CodigoEscola %> AnoLectivo=<%= AnoLectivo %> Momento=<%= Momento %>>
                   <%= Escola %>
                   <Alunos><%= Alunos %></Alunos>
                   <Turmas><%= Turmas %></Turmas>
                   <PreEscolar><%= PreEscolar %></PreEscolar>
               </Agrupamento>
    End Function

    ''' <summary>
    ''' The moment-zero file: the same root without classes.
    ''' </summary>
    Function Root_0M(CodigoEscola As String, AnoLectivo As String, Momento As Integer, Escola As XElement, Alunos As List(Of XElement), PreEscolar As List(Of XElement)) As XElement
        Return <Agrupamento Codigo=<%= CodigoEscola %> AnoLectivo=<%= AnoLectivo %> Momento=<%= Momento %>>
                   <%= Escola %>
                   <Alunos><%= Alunos %></Alunos>
                   <PreEscolar><%= PreEscolar %></PreEscolar>
               </Agrupamento>
    End Function

End Module
