Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_LogCtrAcessoEnvioSIGA table.
	''' </summary>
	<Serializable()> _
	Public Partial Class D_LogCtrAcessoEnvioSIGA
		Inherits ActiveRecord(Of D_LogCtrAcessoEnvioSIGA)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record. The schema is built first so the default and mark-new steps work
		''' against these columns. MarkNew flags the instance as new, so saving it inserts a row
		''' rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is True, ForceDefaults runs in place of InitSetDefaults. When
		''' it is False, no default step runs at all and the record is only marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps SetDefaults for the three constructors that apply defaults before use or loading.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row through LoadByKey. The only primary key defined below is
		''' PK_LogCtrAcessoEnvioSIGA, so keyID is matched against that column.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row through LoadByParam. Taking columnName from the Columns structure keeps it
		''' in step with the ColumnName values defined in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' All four constructors call this first, because the column accessors need the schema that
		''' GetTableSchema builds and registers.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the shared schema on first access when BaseSchema is still Nothing. Static
		''' members such as CreateQuery and the typed column properties can therefore be used
		''' without an instance.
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
		''' Builds the table description once, guarded by IsSchemaInitialized. The order of the
		''' Columns.Add calls fixes the indexes 0 to 9 used by the typed column properties, so
		''' reordering blocks here silently changes which column each accessor returns.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Table name and provider name here must stay identical to the pair passed to
				' AddSchema at the end of the method.
				Dim schema As New TableSchema.Table("D_LogCtrAcessoEnvioSIGA", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' FKSIGEValidadoSIGA and FKSIGEEnviado are nullable Int32 columns declared with
				' IsForeignKey False, so this schema records no relation for them despite the FK
				' prefix.
				Dim colvarFKSIGEValidadoSIGA As New TableSchema.TableColumn(schema)
				colvarFKSIGEValidadoSIGA.ColumnName = "FKSIGEValidadoSIGA"
				colvarFKSIGEValidadoSIGA.DataType = DbType.Int32
				colvarFKSIGEValidadoSIGA.MaxLength = 0
				colvarFKSIGEValidadoSIGA.AutoIncrement = False
				colvarFKSIGEValidadoSIGA.IsNullable = True
				colvarFKSIGEValidadoSIGA.IsPrimaryKey = False
				colvarFKSIGEValidadoSIGA.IsForeignKey = False
				colvarFKSIGEValidadoSIGA.IsReadOnly = False
				schema.Columns.Add(colvarFKSIGEValidadoSIGA)

				Dim colvarFKSIGEEnviado As New TableSchema.TableColumn(schema)
				colvarFKSIGEEnviado.ColumnName = "FKSIGEEnviado"
				colvarFKSIGEEnviado.DataType = DbType.Int32
				colvarFKSIGEEnviado.MaxLength = 0
				colvarFKSIGEEnviado.AutoIncrement = False
				colvarFKSIGEEnviado.IsNullable = True
				colvarFKSIGEEnviado.IsPrimaryKey = False
				colvarFKSIGEEnviado.IsForeignKey = False
				colvarFKSIGEEnviado.IsReadOnly = False
				schema.Columns.Add(colvarFKSIGEEnviado)

				' Ano is a nullable Int32. Its property reads a null as 0, and AnoHasValue reports
				' whether a value is stored.
				Dim colvarAno As New TableSchema.TableColumn(schema)
				colvarAno.ColumnName = "Ano"
				colvarAno.DataType = DbType.Int32
				colvarAno.MaxLength = 0
				colvarAno.AutoIncrement = False
				colvarAno.IsNullable = True
				colvarAno.IsPrimaryKey = False
				colvarAno.IsForeignKey = False
				colvarAno.IsReadOnly = False
				schema.Columns.Add(colvarAno)

				Dim colvarNif As New TableSchema.TableColumn(schema)
				colvarNif.ColumnName = "Nif"
				colvarNif.DataType = DbType.String
				colvarNif.MaxLength = 0
				colvarNif.AutoIncrement = False
				colvarNif.IsNullable = True
				colvarNif.IsPrimaryKey = False
				colvarNif.IsForeignKey = False
				colvarNif.IsReadOnly = False
				schema.Columns.Add(colvarNif)

				' DiaHora is the only DateTime column in this table. Its property falls back to 1
				' January 1900 when the column is null.
				Dim colvarDiaHora As New TableSchema.TableColumn(schema)
				colvarDiaHora.ColumnName = "DiaHora"
				colvarDiaHora.DataType = DbType.DateTime
				colvarDiaHora.MaxLength = 0
				colvarDiaHora.AutoIncrement = False
				colvarDiaHora.IsNullable = True
				colvarDiaHora.IsPrimaryKey = False
				colvarDiaHora.IsForeignKey = False
				colvarDiaHora.IsReadOnly = False
				schema.Columns.Add(colvarDiaHora)

				Dim colvarPontoAcesso As New TableSchema.TableColumn(schema)
				colvarPontoAcesso.ColumnName = "PontoAcesso"
				colvarPontoAcesso.DataType = DbType.String
				colvarPontoAcesso.MaxLength = 0
				colvarPontoAcesso.AutoIncrement = False
				colvarPontoAcesso.IsNullable = True
				colvarPontoAcesso.IsPrimaryKey = False
				colvarPontoAcesso.IsForeignKey = False
				colvarPontoAcesso.IsReadOnly = False
				schema.Columns.Add(colvarPontoAcesso)

				Dim colvarResultado As New TableSchema.TableColumn(schema)
				colvarResultado.ColumnName = "Resultado"
				colvarResultado.DataType = DbType.String
				colvarResultado.MaxLength = 0
				colvarResultado.AutoIncrement = False
				colvarResultado.IsNullable = True
				colvarResultado.IsPrimaryKey = False
				colvarResultado.IsForeignKey = False
				colvarResultado.IsReadOnly = False
				schema.Columns.Add(colvarResultado)

				Dim colvarSentido As New TableSchema.TableColumn(schema)
				colvarSentido.ColumnName = "Sentido"
				colvarSentido.DataType = DbType.String
				colvarSentido.MaxLength = 0
				colvarSentido.AutoIncrement = False
				colvarSentido.IsNullable = True
				colvarSentido.IsPrimaryKey = False
				colvarSentido.IsForeignKey = False
				colvarSentido.IsReadOnly = False
				schema.Columns.Add(colvarSentido)

				Dim colvarCodEscolaMisi As New TableSchema.TableColumn(schema)
				colvarCodEscolaMisi.ColumnName = "CodEscolaMisi"
				colvarCodEscolaMisi.DataType = DbType.String
				colvarCodEscolaMisi.MaxLength = 0
				colvarCodEscolaMisi.AutoIncrement = False
				colvarCodEscolaMisi.IsNullable = True
				colvarCodEscolaMisi.IsPrimaryKey = False
				colvarCodEscolaMisi.IsForeignKey = False
				colvarCodEscolaMisi.IsReadOnly = False
				schema.Columns.Add(colvarCodEscolaMisi)

				' The one primary key: auto-incremented, non-nullable, and added last, which
				' places it at index 9.
				Dim colvarPk_LogCtrAcessoEnvioSIGA As New TableSchema.TableColumn(schema)
				colvarPk_LogCtrAcessoEnvioSIGA.ColumnName = "PK_LogCtrAcessoEnvioSIGA"
				colvarPk_LogCtrAcessoEnvioSIGA.DataType = DbType.Int32
				colvarPk_LogCtrAcessoEnvioSIGA.MaxLength = 0
				colvarPk_LogCtrAcessoEnvioSIGA.AutoIncrement = True
				colvarPk_LogCtrAcessoEnvioSIGA.IsNullable = False
				colvarPk_LogCtrAcessoEnvioSIGA.IsPrimaryKey = True
				colvarPk_LogCtrAcessoEnvioSIGA.IsForeignKey = False
				colvarPk_LogCtrAcessoEnvioSIGA.IsReadOnly = False
				schema.Columns.Add(colvarPk_LogCtrAcessoEnvioSIGA)

				' Assigning BaseSchema makes later reads of the Schema property return this object
				' without rebuilding it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("D_LogCtrAcessoEnvioSIGA", schema)
			End If
		End Sub

		''' <summary>
		''' Going through Schema ensures the table description exists before the Query is created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A null FKSIGEValidadoSIGA reads as 0, so callers cannot tell a stored 0 from a missing
		''' value here. Use FKSIGEValidadoSIGAHasValue for that.
		''' </summary>
		<XmlAttribute("FKSIGEValidadoSIGA")> _
		Public Property FKSIGEValidadoSIGA() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FKSIGEValidadoSIGA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FKSIGEValidadoSIGA, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes Nothing to the column. Setting True stores 0 only when the column
		''' is null; a current value such as 12 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property FKSIGEValidadoSIGAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FKSIGEValidadoSIGA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FKSIGEValidadoSIGA)
				If Not value Then
					SetColumnValue(Columns.FKSIGEValidadoSIGA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FKSIGEValidadoSIGA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null FKSIGEEnviado reads as 0. The companion HasValue property separates that fallback
		''' from a real 0.
		''' </summary>
		<XmlAttribute("FKSIGEEnviado")> _
		Public Property FKSIGEEnviado() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FKSIGEEnviado)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FKSIGEEnviado, value)
			End Set
		End Property

		''' <summary>
		''' Same rule as FKSIGEValidadoSIGAHasValue: False clears to null, and True fills 0 only
		''' when nothing is stored.
		''' </summary>
		<XmlIgnore()> _
		Public Property FKSIGEEnviadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FKSIGEEnviado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FKSIGEEnviado)
				If Not value Then
					SetColumnValue(Columns.FKSIGEEnviado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FKSIGEEnviado, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null Ano reads as 0 rather than failing on the nullable value.
		''' </summary>
		<XmlAttribute("Ano")> _
		Public Property Ano() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ano, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null Ano stores 0. Setting True when Ano already holds a value leaves
		''' it unchanged. Setting False clears it to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If Not value Then
					SetColumnValue(Columns.Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ano, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Nif is stored as a nullable string, so this getter can return Nothing; no fallback is
		''' substituted.
		''' </summary>
		<XmlAttribute("Nif")> _
		Public Property Nif() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nif)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nif, value)
			End Set
		End Property

		''' <summary>
		''' A null DiaHora reads as 1 January 1900. Code that compares dates should check
		''' DiaHoraHasValue first so the fallback is not mistaken for a real timestamp.
		''' </summary>
		<XmlAttribute("DiaHora")> _
		Public Property DiaHora() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaHora)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DiaHora, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes Nothing. Setting True writes 1900-01-01 only when DiaHora is null,
		''' so an existing timestamp is preserved.
		''' </summary>
		<XmlIgnore()> _
		Public Property DiaHoraHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaHora) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaHora)
				If Not value Then
					SetColumnValue(Columns.DiaHora, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DiaHora, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' The string properties PontoAcesso, Resultado, Sentido and CodEscolaMisi pass values
		''' straight through, so null reads back as Nothing.
		''' </summary>
		<XmlAttribute("PontoAcesso")> _
		Public Property PontoAcesso() As String
			Get
				Return GetColumnValue(Of String)(Columns.PontoAcesso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PontoAcesso, value)
			End Set
		End Property

		<XmlAttribute("Resultado")> _
		Public Property Resultado() As String
			Get
				Return GetColumnValue(Of String)(Columns.Resultado)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Resultado, value)
			End Set
		End Property

		<XmlAttribute("Sentido")> _
		Public Property Sentido() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sentido)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sentido, value)
			End Set
		End Property

		<XmlAttribute("CodEscolaMisi")> _
		Public Property CodEscolaMisi() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodEscolaMisi)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodEscolaMisi, value)
			End Set
		End Property

		''' <summary>
		''' The key is read as a plain Integer with no null fallback, matching its non-nullable,
		''' auto-incremented definition.
		''' </summary>
		<XmlAttribute("Pk_LogCtrAcessoEnvioSIGA")> _
		Public Property Pk_LogCtrAcessoEnvioSIGA() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LogCtrAcessoEnvioSIGA)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LogCtrAcessoEnvioSIGA, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column accessor indexes Schema.Columns by position. Index 0 is
		''' FKSIGEValidadoSIGA because it is the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property FKSIGEValidadoSIGAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property FKSIGEEnviadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NifColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DiaHoraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property PontoAcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ResultadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property SentidoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property CodEscolaMisiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 is the primary key, the tenth and last column added. A column inserted earlier
		''' in GetTableSchema would shift it to 10.
		''' </summary>
		Public Shared ReadOnly Property Pk_LogCtrAcessoEnvioSIGAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column names used as keys by GetColumnValue and SetColumnValue. Each string
		''' must equal a ColumnName set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared FKSIGEValidadoSIGA As String = "FKSIGEValidadoSIGA"
			Public Shared FKSIGEEnviado As String = "FKSIGEEnviado"
			Public Shared Ano As String = "Ano"
			Public Shared Nif As String = "Nif"
			Public Shared DiaHora As String = "DiaHora"
			Public Shared PontoAcesso As String = "PontoAcesso"
			Public Shared Resultado As String = "Resultado"
			Public Shared Sentido As String = "Sentido"
			Public Shared CodEscolaMisi As String = "CodEscolaMisi"
			''' <summary>
			''' Uses the uppercase PK_ spelling of the database column, while the field and property
			''' names use Pk_.
			''' </summary>
			Public Shared Pk_LogCtrAcessoEnvioSIGA As String = "PK_LogCtrAcessoEnvioSIGA"
		End Structure
#End Region
	End Class
End Namespace
