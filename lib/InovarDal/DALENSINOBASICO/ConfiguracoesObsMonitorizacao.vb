Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ConfiguracoesObsMonitorizacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ConfiguracoesObsMonitorizacao
		Inherits ActiveRecord(Of ConfiguracoesObsMonitorizacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Marks the record new only after the schema exists and defaults are applied. The key and
		''' column constructors load an existing row instead and do not call MarkNew.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one skips InitSetDefaults. ForceDefaults runs
		''' only when useDatabaseDefaults is True, so passing False builds a new record with no
		''' defaults applied here at all.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Thin wrapper over the base SetDefaults, shared by the parameterless, key and column
		''' constructors so they apply defaults in the same way.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are set before LoadByKey runs, and MarkNew is not called. Whether the loaded
		''' record counts as new is left to the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be one of the Columns strings, for example Columns.AnoLectivo. Those
		''' strings hold the database spelling the schema registers, which differs in case from some
		''' property names.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the table schema exists before any column value
		''' is read or written through GetColumnValue or SetColumnValue.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor: when BaseSchema is still Nothing it builds the schema through
		''' SetSQLProps. This lets CreateQuery and the typed column properties work before any
		''' instance has been constructed.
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
		''' Builds the table description only while IsSchemaInitialized is false. The order of the
		''' Add calls below fixes the positions that the typed column properties read, so inserting
		''' or reordering a column means renumbering those properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name and provider name here must match the ones passed to AddSchema at
				' the end, or the registered schema and this one would describe different things.
				Dim schema As New TableSchema.Table("M_ConfiguracoesObsMonitorizacao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key: AutoIncrement and not nullable. It is the only column whose
				' property reads a plain Integer with no null handling.
				Dim colvarPk_ConfiguracoesObsMonitorizacao As New TableSchema.TableColumn(schema)
				colvarPk_ConfiguracoesObsMonitorizacao.ColumnName = "PK_ConfiguracoesObsMonitorizacao"
				colvarPk_ConfiguracoesObsMonitorizacao.DataType = DbType.Int32
				colvarPk_ConfiguracoesObsMonitorizacao.MaxLength = 0
				colvarPk_ConfiguracoesObsMonitorizacao.AutoIncrement = True
				colvarPk_ConfiguracoesObsMonitorizacao.IsNullable = False
				colvarPk_ConfiguracoesObsMonitorizacao.IsPrimaryKey = True
				colvarPk_ConfiguracoesObsMonitorizacao.IsForeignKey = False
				colvarPk_ConfiguracoesObsMonitorizacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_ConfiguracoesObsMonitorizacao)

				' This and every column after it is nullable. That is why each matching property
				' below maps a database null to 0 or False and has a HasValue companion.
				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				Dim colvarFk_NivelDeEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelDeEnsino.ColumnName = "FK_NivelDeEnsino"
				colvarFk_NivelDeEnsino.DataType = DbType.Int32
				colvarFk_NivelDeEnsino.MaxLength = 0
				colvarFk_NivelDeEnsino.AutoIncrement = False
				colvarFk_NivelDeEnsino.IsNullable = True
				colvarFk_NivelDeEnsino.IsPrimaryKey = False
				colvarFk_NivelDeEnsino.IsForeignKey = False
				colvarFk_NivelDeEnsino.IsReadOnly = False
				schema.Columns.Add(colvarFk_NivelDeEnsino)

				Dim colvarRelacionaComDescritor As New TableSchema.TableColumn(schema)
				colvarRelacionaComDescritor.ColumnName = "RelacionaComDescritor"
				colvarRelacionaComDescritor.DataType = DbType.Boolean
				colvarRelacionaComDescritor.MaxLength = 0
				colvarRelacionaComDescritor.AutoIncrement = False
				colvarRelacionaComDescritor.IsNullable = True
				colvarRelacionaComDescritor.IsPrimaryKey = False
				colvarRelacionaComDescritor.IsForeignKey = False
				colvarRelacionaComDescritor.IsReadOnly = False
				schema.Columns.Add(colvarRelacionaComDescritor)

				Dim colvarRelacionaComConteudo As New TableSchema.TableColumn(schema)
				colvarRelacionaComConteudo.ColumnName = "RelacionaComConteudo"
				colvarRelacionaComConteudo.DataType = DbType.Boolean
				colvarRelacionaComConteudo.MaxLength = 0
				colvarRelacionaComConteudo.AutoIncrement = False
				colvarRelacionaComConteudo.IsNullable = True
				colvarRelacionaComConteudo.IsPrimaryKey = False
				colvarRelacionaComConteudo.IsForeignKey = False
				colvarRelacionaComConteudo.IsReadOnly = False
				schema.Columns.Add(colvarRelacionaComConteudo)

				Dim colvarRelacionaComDominio As New TableSchema.TableColumn(schema)
				colvarRelacionaComDominio.ColumnName = "RelacionaComDominio"
				colvarRelacionaComDominio.DataType = DbType.Boolean
				colvarRelacionaComDominio.MaxLength = 0
				colvarRelacionaComDominio.AutoIncrement = False
				colvarRelacionaComDominio.IsNullable = True
				colvarRelacionaComDominio.IsPrimaryKey = False
				colvarRelacionaComDominio.IsForeignKey = False
				colvarRelacionaComDominio.IsReadOnly = False
				schema.Columns.Add(colvarRelacionaComDominio)

				' The schema is stored in BaseSchema and registered with the provider under the
				' table name, both inside the guard, so later calls reuse this one instance.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ConfiguracoesObsMonitorizacao", schema)
			End If
		End Sub

		''' <summary>
		''' Going through Schema rather than BaseSchema guarantees the schema is built before the
		''' query is created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ConfiguracoesObsMonitorizacao")> _
		Public Property Pk_ConfiguracoesObsMonitorizacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ConfiguracoesObsMonitorizacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ConfiguracoesObsMonitorizacao, value)
			End Set
		End Property

		''' <summary>
		''' A database null reads as 0, so a 0 from this getter cannot tell a stored 0 from a
		''' missing value. AnoLectivoHasValue makes that distinction.
		''' </summary>
		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Setting False stores Nothing, which is a null. Setting True writes 0 only when the
		''' column is null and otherwise keeps the stored value. For example, null with True becomes
		''' 0, while 7 with True stays 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 mapping as AnoLectivo. The column is stored as "FK_NivelDeEnsino", while
		''' the property and XML attribute are spelled "Fk_NivelDeEnsino".
		''' </summary>
		<XmlAttribute("Fk_NivelDeEnsino")> _
		Public Property Fk_NivelDeEnsino() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelDeEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelDeEnsino, value)
			End Set
		End Property

		''' <summary>
		''' Same rules as AnoLectivoHasValue: False writes null, and True writes 0 only over a null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_NivelDeEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelDeEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelDeEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelDeEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelDeEnsino, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null reads as False, so False is ambiguous between a stored False and no value;
		''' RelacionaComDescritorHasValue separates the two.
		''' </summary>
		<XmlAttribute("RelacionaComDescritor")> _
		Public Property RelacionaComDescritor() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RelacionaComDescritor)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RelacionaComDescritor, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores False, not True. It only makes the value non-null
		''' and leaves an existing True or False untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property RelacionaComDescritorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RelacionaComDescritor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RelacionaComDescritor)
				If Not value Then
					SetColumnValue(Columns.RelacionaComDescritor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RelacionaComDescritor, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-False mapping as RelacionaComDescritor.
		''' </summary>
		<XmlAttribute("RelacionaComConteudo")> _
		Public Property RelacionaComConteudo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RelacionaComConteudo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RelacionaComConteudo, value)
			End Set
		End Property

		''' <summary>
		''' True over a null stores False, and False clears the column to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property RelacionaComConteudoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RelacionaComConteudo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RelacionaComConteudo)
				If Not value Then
					SetColumnValue(Columns.RelacionaComConteudo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RelacionaComConteudo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False, as with the other flag columns.
		''' </summary>
		<XmlAttribute("RelacionaComDominio")> _
		Public Property RelacionaComDominio() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RelacionaComDominio)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RelacionaComDominio, value)
			End Set
		End Property

		''' <summary>
		''' Same HasValue rules: False clears to null, and True writes False only when the column is
		''' null.
		''' </summary>
		<XmlIgnore()> _
		Public Property RelacionaComDominioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RelacionaComDominio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RelacionaComDominio)
				If Not value Then
					SetColumnValue(Columns.RelacionaComDominio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RelacionaComDominio, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is right only because the key column is the first one added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ConfiguracoesObsMonitorizacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelDeEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property RelacionaComDescritorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property RelacionaComConteudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 is the last of the six columns added. These properties look columns up by
		''' position, not by name.
		''' </summary>
		Public Shared ReadOnly Property RelacionaComDominioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the exact database column names used by every GetColumnValue and SetColumnValue
		''' call. Each string must equal the ColumnName set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure must declare at least one instance member, so this field is what
			''' makes Columns a legal structure; the column names themselves are all Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ConfiguracoesObsMonitorizacao As String = "PK_ConfiguracoesObsMonitorizacao"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_NivelDeEnsino As String = "FK_NivelDeEnsino"
			Public Shared RelacionaComDescritor As String = "RelacionaComDescritor"
			Public Shared RelacionaComConteudo As String = "RelacionaComConteudo"
			Public Shared RelacionaComDominio As String = "RelacionaComDominio"
		End Structure
#End Region
	End Class
End Namespace
