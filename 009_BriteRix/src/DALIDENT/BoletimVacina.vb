Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the I_BoletimVacinas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class BoletimVacina
		Inherits ActiveRecord(Of BoletimVacina)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record: the schema is ensured, SetDefaults runs, and MarkNew makes a
		''' later save insert a row, with the database generating PK_BoletimVacina.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True loads each column's database default through ForceDefaults. False skips defaults
		''' entirely, so SetDefaults is not called as it is in the parameterless constructor.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the parameterless, key and column constructors one shared call to SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches the row whose PK_BoletimVacina equals keyID. SetSQLProps runs first so the table
		''' definition exists before the load reads columns.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. For example, New BoletimVacina(Columns.Id_Aluno, 42) reads a row
		''' with ID_Aluno = 42. Pass Columns names so the string matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property route through here, so the table definition is
		''' in place before any column is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily when a shared caller, such as CreateQuery or a typed column
		''' property, arrives before any instance has been constructed.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Only the first call builds the table, and IsSchemaInitialized turns later calls into
		''' no-ops. Columns are added in a fixed order that the typed column properties rely on by
		''' index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table is bound to the SubSonicProviderIdentificacao provider, the same one
				' DALIDENT.DB builds its queries on.
				Dim schema As New TableSchema.Table("I_BoletimVacinas", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_BoletimVacina As New TableSchema.TableColumn(schema)
				colvarPk_BoletimVacina.ColumnName = "PK_BoletimVacina"
				colvarPk_BoletimVacina.DataType = DbType.Int32
				colvarPk_BoletimVacina.MaxLength = 0
				' The database generates the key, so a new record carries no real key until it is
				' saved.
				colvarPk_BoletimVacina.AutoIncrement = True
				colvarPk_BoletimVacina.IsNullable = False
				colvarPk_BoletimVacina.IsPrimaryKey = True
				colvarPk_BoletimVacina.IsForeignKey = False
				colvarPk_BoletimVacina.IsReadOnly = False
				schema.Columns.Add(colvarPk_BoletimVacina)

				Dim colvarId_Aluno As New TableSchema.TableColumn(schema)
				colvarId_Aluno.ColumnName = "ID_Aluno"
				colvarId_Aluno.DataType = DbType.Int32
				colvarId_Aluno.MaxLength = 0
				colvarId_Aluno.AutoIncrement = False
				' Every column after the key is nullable. That is why each one has a HasValue
				' companion property below.
				colvarId_Aluno.IsNullable = True
				colvarId_Aluno.IsPrimaryKey = False
				colvarId_Aluno.IsForeignKey = False
				colvarId_Aluno.IsReadOnly = False
				schema.Columns.Add(colvarId_Aluno)

				Dim colvarId_Vacina As New TableSchema.TableColumn(schema)
				colvarId_Vacina.ColumnName = "ID_Vacina"
				colvarId_Vacina.DataType = DbType.Int32
				colvarId_Vacina.MaxLength = 0
				colvarId_Vacina.AutoIncrement = False
				colvarId_Vacina.IsNullable = True
				colvarId_Vacina.IsPrimaryKey = False
				colvarId_Vacina.IsForeignKey = False
				colvarId_Vacina.IsReadOnly = False
				schema.Columns.Add(colvarId_Vacina)

				' The next-dose and last-dose dates are both nullable DateTime columns.
				Dim colvarProxima_Dose As New TableSchema.TableColumn(schema)
				colvarProxima_Dose.ColumnName = "Proxima_Dose"
				colvarProxima_Dose.DataType = DbType.DateTime
				colvarProxima_Dose.MaxLength = 0
				colvarProxima_Dose.AutoIncrement = False
				colvarProxima_Dose.IsNullable = True
				colvarProxima_Dose.IsPrimaryKey = False
				colvarProxima_Dose.IsForeignKey = False
				colvarProxima_Dose.IsReadOnly = False
				schema.Columns.Add(colvarProxima_Dose)

				Dim colvarUltima_Dose As New TableSchema.TableColumn(schema)
				colvarUltima_Dose.ColumnName = "Ultima_Dose"
				colvarUltima_Dose.DataType = DbType.DateTime
				colvarUltima_Dose.MaxLength = 0
				colvarUltima_Dose.AutoIncrement = False
				colvarUltima_Dose.IsNullable = True
				colvarUltima_Dose.IsPrimaryKey = False
				colvarUltima_Dose.IsForeignKey = False
				colvarUltima_Dose.IsReadOnly = False
				schema.Columns.Add(colvarUltima_Dose)

				Dim colvarAtrasada As New TableSchema.TableColumn(schema)
				colvarAtrasada.ColumnName = "Atrasada"
				colvarAtrasada.DataType = DbType.Boolean
				colvarAtrasada.MaxLength = 0
				colvarAtrasada.AutoIncrement = False
				colvarAtrasada.IsNullable = True
				colvarAtrasada.IsPrimaryKey = False
				colvarAtrasada.IsForeignKey = False
				colvarAtrasada.IsReadOnly = False
				schema.Columns.Add(colvarAtrasada)

				Dim colvarData_Hora_Alt As New TableSchema.TableColumn(schema)
				colvarData_Hora_Alt.ColumnName = "Data_Hora_Alt"
				colvarData_Hora_Alt.DataType = DbType.DateTime
				colvarData_Hora_Alt.MaxLength = 0
				colvarData_Hora_Alt.AutoIncrement = False
				colvarData_Hora_Alt.IsNullable = True
				colvarData_Hora_Alt.IsPrimaryKey = False
				colvarData_Hora_Alt.IsForeignKey = False
				colvarData_Hora_Alt.IsReadOnly = False
				schema.Columns.Add(colvarData_Hora_Alt)

				Dim colvarId_Posto As New TableSchema.TableColumn(schema)
				colvarId_Posto.ColumnName = "ID_Posto"
				colvarId_Posto.DataType = DbType.Int32
				colvarId_Posto.MaxLength = 0
				colvarId_Posto.AutoIncrement = False
				colvarId_Posto.IsNullable = True
				colvarId_Posto.IsPrimaryKey = False
				colvarId_Posto.IsForeignKey = False
				colvarId_Posto.IsReadOnly = False
				schema.Columns.Add(colvarId_Posto)

				Dim colvarId_Utilizador As New TableSchema.TableColumn(schema)
				colvarId_Utilizador.ColumnName = "ID_Utilizador"
				colvarId_Utilizador.DataType = DbType.Int32
				colvarId_Utilizador.MaxLength = 0
				colvarId_Utilizador.AutoIncrement = False
				colvarId_Utilizador.IsNullable = True
				colvarId_Utilizador.IsPrimaryKey = False
				colvarId_Utilizador.IsForeignKey = False
				colvarId_Utilizador.IsReadOnly = False
				schema.Columns.Add(colvarId_Utilizador)

				Dim colvarTerminada As New TableSchema.TableColumn(schema)
				colvarTerminada.ColumnName = "Terminada"
				colvarTerminada.DataType = DbType.Boolean
				colvarTerminada.MaxLength = 0
				colvarTerminada.AutoIncrement = False
				colvarTerminada.IsNullable = True
				colvarTerminada.IsPrimaryKey = False
				colvarTerminada.IsForeignKey = False
				colvarTerminada.IsReadOnly = False
				schema.Columns.Add(colvarTerminada)

				' Registering the schema under I_BoletimVacinas lets provider-level queries find
				' these ten columns. The class keeps the same object in BaseSchema.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("I_BoletimVacinas", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a SubSonic Query over this table, built from the lazily created schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key column is not nullable, so it is read directly as Integer with no placeholder
		''' for a missing value.
		''' </summary>
		<XmlAttribute("Pk_BoletimVacina")> _
		Public Property Pk_BoletimVacina() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_BoletimVacina)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_BoletimVacina, value)
			End Set
		End Property

		<XmlAttribute("Id_Aluno")> _
		Public Property Id_Aluno() As Integer
			Get
				' A database null reads back as 0, so 0 alone cannot separate a missing student
				' from an ID of 0. Id_AlunoHasValue makes that distinction.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Aluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Aluno, value)
			End Set
		End Property

		''' <summary>
		''' This property is excluded from XML. The value property serializes its placeholder
		''' instead, so null and 0 look identical in XML output.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to null. True acts only on a null column, writing 0, and
				' leaves an existing value as is. Example: ID_Aluno is null, set True, and
				' Id_Aluno then returns 0 while HasValue returns True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Aluno)
				If Not value Then
					SetColumnValue(Columns.Id_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Id_Vacina")> _
		Public Property Id_Vacina() As Integer
			Get
				' Follows the same null-to-0 rule as Id_Aluno.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Vacina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Vacina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Id_VacinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Vacina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Uses the same clear-or-fill pattern, with 0 as the fill value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Vacina)
				If Not value Then
					SetColumnValue(Columns.Id_Vacina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Vacina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Proxima_Dose")> _
		Public Property Proxima_Dose() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Proxima_Dose)
				If columnValue Is Nothing Then
					' A null date reads as 1 January 1900, the same value the HasValue setter
					' writes, so a date stored as 1900-01-01 reads the same as null.
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Proxima_Dose, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Proxima_DoseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Proxima_Dose) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a null Proxima_Dose stores 1900-01-01, False stores null, and True on a
				' stored date keeps that date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Proxima_Dose)
				If Not value Then
					SetColumnValue(Columns.Proxima_Dose, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Proxima_Dose, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Ultima_Dose")> _
		Public Property Ultima_Dose() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Ultima_Dose)
				If columnValue Is Nothing Then
					' Uses the same 1900-01-01 placeholder as Proxima_Dose.
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Ultima_Dose, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Ultima_DoseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Ultima_Dose) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True fills a null Ultima_Dose with 1900-01-01, and False clears it.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Ultima_Dose)
				If Not value Then
					SetColumnValue(Columns.Ultima_Dose, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ultima_Dose, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Atrasada")> _
		Public Property Atrasada() As Boolean
			Get
				' Null reads as False, so an unset flag and an explicit False look alike.
				' AtrasadaHasValue tells them apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Atrasada)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Atrasada, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AtrasadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Atrasada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a null Atrasada stores False, so the flag becomes present but still
				' reads False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Atrasada)
				If Not value Then
					SetColumnValue(Columns.Atrasada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Atrasada, False)
				End If
			End Set
		End Property

		<XmlAttribute("Data_Hora_Alt")> _
		Public Property Data_Hora_Alt() As DateTime
			Get
				' Applies the same 1900-01-01 placeholder to the Data_Hora_Alt timestamp.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Hora_Alt)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data_Hora_Alt, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Data_Hora_AltHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Hora_Alt) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Hora_Alt)
				If Not value Then
					SetColumnValue(Columns.Data_Hora_Alt, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data_Hora_Alt, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Id_Posto")> _
		Public Property Id_Posto() As Integer
			Get
				' A null ID_Posto reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Posto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Posto, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Id_PostoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Posto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Posto)
				If Not value Then
					SetColumnValue(Columns.Id_Posto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Posto, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Id_Utilizador")> _
		Public Property Id_Utilizador() As Integer
			Get
				' A null ID_Utilizador reads as 0. Id_UtilizadorHasValue separates that from a
				' stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Utilizador)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Utilizador, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Id_UtilizadorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Utilizador) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Utilizador)
				If Not value Then
					SetColumnValue(Columns.Id_Utilizador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Utilizador, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Terminada")> _
		Public Property Terminada() As Boolean
			Get
				' A null Terminada reads as False, like Atrasada.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Terminada)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Terminada, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TerminadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Terminada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Terminada)
				If Not value Then
					SetColumnValue(Columns.Terminada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Terminada, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 matches the first Add call in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_BoletimVacinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 is ID_Aluno only because it was the second column added. Inserting a column
		''' before Proxima_Dose would make Columns(3) return the new column, shifting every index
		''' after it.
		''' </summary>
		Public Shared ReadOnly Property Id_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Id_VacinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Proxima_DoseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Ultima_DoseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property AtrasadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Data_Hora_AltColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Id_PostoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Id_UtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property TerminadaColumn() As TableSchema.TableColumn
			Get
				' Index 9 is the last of the ten columns added, numbered 0 to 9.
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' A VB structure needs an instance member, which is why x is present. The shared strings
		''' are the column keys for GetColumnValue and SetColumnValue.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' Each string must match ColumnName exactly, for example "PK_BoletimVacina" while the
			''' property is spelled Pk_BoletimVacina.
			''' </summary>
			Public Shared Pk_BoletimVacina As String = "PK_BoletimVacina"
			Public Shared Id_Aluno As String = "ID_Aluno"
			Public Shared Id_Vacina As String = "ID_Vacina"
			Public Shared Proxima_Dose As String = "Proxima_Dose"
			Public Shared Ultima_Dose As String = "Ultima_Dose"
			Public Shared Atrasada As String = "Atrasada"
			Public Shared Data_Hora_Alt As String = "Data_Hora_Alt"
			Public Shared Id_Posto As String = "ID_Posto"
			Public Shared Id_Utilizador As String = "ID_Utilizador"
			Public Shared Terminada As String = "Terminada"
		End Structure
#End Region
	End Class
End Namespace
