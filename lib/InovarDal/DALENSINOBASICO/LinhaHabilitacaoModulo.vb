Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_LinhaHabilitacaoModulo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LinhaHabilitacaoModulo
		Inherits ActiveRecord(Of LinhaHabilitacaoModulo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record. SetSQLProps runs first so the table layout is registered,
		''' SetDefaults then fills the column defaults, and MarkNew flags the instance as new so a
		''' later save inserts a row rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, no defaults step runs and every column starts unset.
		''' When True, ForceDefaults replaces the SetDefaults call that the parameterless
		''' constructor uses.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The parameterless, key and column constructors all route through this wrapper, so they
		''' share one call to the base-class SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value. SetSQLProps must run before LoadByKey so
		''' the column layout the row is read into already exists.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. columnName should be a database column name such as
		''' Columns.Fk_Modulo ("FK_Modulo"), not the property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property reach the schema build through here. The table
		''' layout is therefore built on first use, not when the type loads.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor. A Nothing BaseSchema triggers the build, so the shared column accessors
		''' and CreateQuery work before any instance has been created.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' This guard makes the build run only while the base class reports the schema as
			' uninitialized. Later calls return at once and reuse BaseSchema.
			If Not IsSchemaInitialized Then
				' Binds table M_LinhaHabilitacaoModulo, owner dbo, to the provider named
				' SubSonicProviderEnsinoBasico. The same provider name is used when the schema is
				' registered at the end.
				Dim schema As New TableSchema.Table("M_LinhaHabilitacaoModulo", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and the typed column accessors read them
				' back by position. Index 0 must stay the key; inserting or reordering a column
				' here shifts every later index.
				Dim colvarPk_LinhaHabilitacaoModulo As New TableSchema.TableColumn(schema)
				colvarPk_LinhaHabilitacaoModulo.ColumnName = "PK_LinhaHabilitacaoModulo"
				colvarPk_LinhaHabilitacaoModulo.DataType = DbType.Int32
				colvarPk_LinhaHabilitacaoModulo.MaxLength = 0
				' The key is generated by the database and is the only column declared
				' non-nullable. Every other column below allows NULL, which is why the Int32 and
				' Boolean ones get HasValue companion properties.
				colvarPk_LinhaHabilitacaoModulo.AutoIncrement = True
				colvarPk_LinhaHabilitacaoModulo.IsNullable = False
				colvarPk_LinhaHabilitacaoModulo.IsPrimaryKey = True
				colvarPk_LinhaHabilitacaoModulo.IsForeignKey = False
				colvarPk_LinhaHabilitacaoModulo.IsReadOnly = False
				schema.Columns.Add(colvarPk_LinhaHabilitacaoModulo)

				Dim colvarFk_AnoEscolar As New TableSchema.TableColumn(schema)
				colvarFk_AnoEscolar.ColumnName = "FK_AnoEscolar"
				colvarFk_AnoEscolar.DataType = DbType.Int32
				colvarFk_AnoEscolar.MaxLength = 0
				colvarFk_AnoEscolar.AutoIncrement = False
				colvarFk_AnoEscolar.IsNullable = True
				colvarFk_AnoEscolar.IsPrimaryKey = False
				colvarFk_AnoEscolar.IsForeignKey = False
				colvarFk_AnoEscolar.IsReadOnly = False
				schema.Columns.Add(colvarFk_AnoEscolar)

				Dim colvarFk_AvaliacaoQuantitativaQualitativa As New TableSchema.TableColumn(schema)
				colvarFk_AvaliacaoQuantitativaQualitativa.ColumnName = "FK_AvaliacaoQuantitativaQualitativa"
				colvarFk_AvaliacaoQuantitativaQualitativa.DataType = DbType.Int32
				colvarFk_AvaliacaoQuantitativaQualitativa.MaxLength = 0
				colvarFk_AvaliacaoQuantitativaQualitativa.AutoIncrement = False
				colvarFk_AvaliacaoQuantitativaQualitativa.IsNullable = True
				colvarFk_AvaliacaoQuantitativaQualitativa.IsPrimaryKey = False
				colvarFk_AvaliacaoQuantitativaQualitativa.IsForeignKey = False
				colvarFk_AvaliacaoQuantitativaQualitativa.IsReadOnly = False
				schema.Columns.Add(colvarFk_AvaliacaoQuantitativaQualitativa)

				Dim colvarFk_HabilitacoesProfij As New TableSchema.TableColumn(schema)
				colvarFk_HabilitacoesProfij.ColumnName = "FK_HabilitacoesProfij"
				colvarFk_HabilitacoesProfij.DataType = DbType.Int32
				colvarFk_HabilitacoesProfij.MaxLength = 0
				colvarFk_HabilitacoesProfij.AutoIncrement = False
				colvarFk_HabilitacoesProfij.IsNullable = True
				colvarFk_HabilitacoesProfij.IsPrimaryKey = False
				colvarFk_HabilitacoesProfij.IsForeignKey = False
				colvarFk_HabilitacoesProfij.IsReadOnly = False
				schema.Columns.Add(colvarFk_HabilitacoesProfij)

				Dim colvarFk_Modulo As New TableSchema.TableColumn(schema)
				colvarFk_Modulo.ColumnName = "FK_Modulo"
				colvarFk_Modulo.DataType = DbType.Int32
				colvarFk_Modulo.MaxLength = 0
				colvarFk_Modulo.AutoIncrement = False
				colvarFk_Modulo.IsNullable = True
				colvarFk_Modulo.IsPrimaryKey = False
				colvarFk_Modulo.IsForeignKey = False
				colvarFk_Modulo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Modulo)

				' Nota, NotaDescricao and TipoComponente are strings. Their properties return
				' GetColumnValue(Of String) directly, with no substitute value and no HasValue
				' companion.
				Dim colvarNota As New TableSchema.TableColumn(schema)
				colvarNota.ColumnName = "Nota"
				colvarNota.DataType = DbType.String
				colvarNota.MaxLength = 0
				colvarNota.AutoIncrement = False
				colvarNota.IsNullable = True
				colvarNota.IsPrimaryKey = False
				colvarNota.IsForeignKey = False
				colvarNota.IsReadOnly = False
				schema.Columns.Add(colvarNota)

				Dim colvarNotaDescricao As New TableSchema.TableColumn(schema)
				colvarNotaDescricao.ColumnName = "NotaDescricao"
				colvarNotaDescricao.DataType = DbType.String
				colvarNotaDescricao.MaxLength = 0
				colvarNotaDescricao.AutoIncrement = False
				colvarNotaDescricao.IsNullable = True
				colvarNotaDescricao.IsPrimaryKey = False
				colvarNotaDescricao.IsForeignKey = False
				colvarNotaDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNotaDescricao)

				Dim colvarNotaPositiva As New TableSchema.TableColumn(schema)
				colvarNotaPositiva.ColumnName = "NotaPositiva"
				colvarNotaPositiva.DataType = DbType.Boolean
				colvarNotaPositiva.MaxLength = 0
				colvarNotaPositiva.AutoIncrement = False
				colvarNotaPositiva.IsNullable = True
				colvarNotaPositiva.IsPrimaryKey = False
				colvarNotaPositiva.IsForeignKey = False
				colvarNotaPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNotaPositiva)

				Dim colvarTipoComponente As New TableSchema.TableColumn(schema)
				colvarTipoComponente.ColumnName = "TipoComponente"
				colvarTipoComponente.DataType = DbType.String
				colvarTipoComponente.MaxLength = 0
				colvarTipoComponente.AutoIncrement = False
				colvarTipoComponente.IsNullable = True
				colvarTipoComponente.IsPrimaryKey = False
				colvarTipoComponente.IsForeignKey = False
				colvarTipoComponente.IsReadOnly = False
				schema.Columns.Add(colvarTipoComponente)

				' Runs only after all nine columns are added. The finished schema is stored on the
				' base class and registered with the provider under the table name, so both see
				' the complete layout.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_LinhaHabilitacaoModulo", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a query over this table. Reading Schema first guarantees the column layout exists
		''' before the query is made.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Typed as plain Integer, not Nullable, because the key column is declared non-nullable
		''' and has no HasValue companion.
		''' </summary>
		<XmlAttribute("Pk_LinhaHabilitacaoModulo")> _
		Public Property Pk_LinhaHabilitacaoModulo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LinhaHabilitacaoModulo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LinhaHabilitacaoModulo, value)
			End Set
		End Property

		''' <summary>
		''' The getter turns NULL into 0, so 0 can mean either a stored 0 or no value;
		''' Fk_AnoEscolarHasValue tells them apart. The setter always stores a value, so assigning 0
		''' makes HasValue True.
		''' </summary>
		<XmlAttribute("Fk_AnoEscolar")> _
		Public Property Fk_AnoEscolar() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AnoEscolar, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML serialization, so only the value attribute is written. A NULL column
		''' therefore serializes as 0 through the getter above.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AnoEscolarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to NULL. Setting True writes 0 only when the
				' column is NULL, so an existing value is kept. Trace: NULL then True gives 0; 7
				' then True stays 7; 7 then False gives NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar)
				If Not value Then
					SetColumnValue(Columns.Fk_AnoEscolar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AnoEscolar, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Follows the same NULL-to-0 rule as Fk_AnoEscolar. Check
		''' Fk_AvaliacaoQuantitativaQualitativaHasValue before treating a returned 0 as stored data.
		''' </summary>
		<XmlAttribute("Fk_AvaliacaoQuantitativaQualitativa")> _
		Public Property Fk_AvaliacaoQuantitativaQualitativa() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoQuantitativaQualitativa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AvaliacaoQuantitativaQualitativa, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AvaliacaoQuantitativaQualitativaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoQuantitativaQualitativa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read before the branch so that True can leave an existing
				' value untouched and only fill a NULL with 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoQuantitativaQualitativa)
				If Not value Then
					SetColumnValue(Columns.Fk_AvaliacaoQuantitativaQualitativa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AvaliacaoQuantitativaQualitativa, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0 here as well. Fk_HabilitacoesProfijHasValue is the only way to tell a
		''' stored 0 from an absent value.
		''' </summary>
		<XmlAttribute("Fk_HabilitacoesProfij")> _
		Public Property Fk_HabilitacoesProfij() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesProfij)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_HabilitacoesProfij, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_HabilitacoesProfijHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesProfij) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesProfij)
				If Not value Then
					SetColumnValue(Columns.Fk_HabilitacoesProfij, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_HabilitacoesProfij, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. Fk_ModuloHasValue separates an unset module reference from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_Modulo")> _
		Public Property Fk_Modulo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Modulo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Mirrors the other HasValue setters: False writes NULL, and True fills 0 only
				' when the column is currently NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo)
				If Not value Then
					SetColumnValue(Columns.Fk_Modulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Modulo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Nota")> _
		Public Property Nota() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota, value)
			End Set
		End Property

		<XmlAttribute("NotaDescricao")> _
		Public Property NotaDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaDescricao, value)
			End Set
		End Property

		''' <summary>
		''' The getter maps NULL to False, so False can mean a stored False or no value.
		''' NotaPositivaHasValue distinguishes the two.
		''' </summary>
		<XmlAttribute("NotaPositiva")> _
		Public Property NotaPositiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NotaPositiva, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NotaPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' On a NULL column, True stores False as a placeholder. It never flips an existing
				' True or False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPositiva)
				If Not value Then
					SetColumnValue(Columns.NotaPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NotaPositiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' TipoComponente is the last column, index 8. Like the other strings it has no NULL
		''' substitute.
		''' </summary>
		<XmlAttribute("TipoComponente")> _
		Public Property TipoComponente() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoComponente)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoComponente, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookup into the order built in GetTableSchema. Index 0 is
		''' PK_LinhaHabilitacaoModulo only while the key is added first.
		''' </summary>
		Public Shared ReadOnly Property Pk_LinhaHabilitacaoModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoEscolarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AvaliacaoQuantitativaQualitativaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_HabilitacoesProfijColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 matches FK_Modulo because it is the fifth column added, after the key and three
		''' other foreign-key columns.
		''' </summary>
		Public Shared ReadOnly Property Fk_ModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NotaDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NotaPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 is the last of the nine columns. Adding a column earlier in GetTableSchema would
		''' change what this returns.
		''' </summary>
		Public Shared ReadOnly Property TipoComponenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names passed to GetColumnValue and SetColumnValue. Field names
		''' keep a Pk/Fk prefix, while the values use the database's upper-case PK_/FK_ form.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member, and every other
			''' field here is Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_LinhaHabilitacaoModulo As String = "PK_LinhaHabilitacaoModulo"
			Public Shared Fk_AnoEscolar As String = "FK_AnoEscolar"
			Public Shared Fk_AvaliacaoQuantitativaQualitativa As String = "FK_AvaliacaoQuantitativaQualitativa"
			Public Shared Fk_HabilitacoesProfij As String = "FK_HabilitacoesProfij"
			Public Shared Fk_Modulo As String = "FK_Modulo"
			Public Shared Nota As String = "Nota"
			Public Shared NotaDescricao As String = "NotaDescricao"
			Public Shared NotaPositiva As String = "NotaPositiva"
			Public Shared TipoComponente As String = "TipoComponente"
		End Structure
#End Region
	End Class
End Namespace
