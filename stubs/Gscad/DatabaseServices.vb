' Stand-in for GstarCAD's Gssoft.Gscad.DatabaseServices (a CAD system, not rebuilt): only what the plug-in
' calls. A Database holds its objects by ObjectId; a committed Transaction prints each entity it added, one
' line each, which is how a user sees the drawing here.
Imports System.Globalization
Imports System.IO
Imports Gssoft.Gscad.Colors
Imports Gssoft.Gscad.Geometry

Namespace Gssoft.Gscad.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
    End Enum

    Public Enum TextHorizontalMode
        TextCenter = 1
    End Enum

    Public Enum TextVerticalMode
        TextBottom = 1
        TextVerticalMid = 2
        TextTop = 3
    End Enum

    Public Structure ObjectId
        Friend ReadOnly Database As Database
        Friend ReadOnly Number As Long

        Friend Sub New(database As Database, number As Long)
            Me.Database = database
            Me.Number = number
        End Sub

        Public ReadOnly Property IsNull As Boolean
            Get
                Return Database Is Nothing
            End Get
        End Property

        ''' <summary>
        ''' The mode is ignored in this stub, so an object fetched for read can still be changed;
        ''' GstarCAD opens it in the mode given and refuses writes to an object that is open only
        ''' for read.
        ''' </summary>
        Public Function GetObject(mode As OpenMode) As DBObject
            Return Database.GetObject(Me)
        End Function

        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.Database Is b.Database AndAlso a.Number = b.Number
        End Operator

        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return Not a = b
        End Operator
    End Structure

    Public Class ObjectIdCollection
        Inherits List(Of ObjectId)

        Public Sub New(ids As ObjectId())
            MyBase.New(ids)
        End Sub
    End Class

    Public Structure TypedValue
        Friend ReadOnly TypeCode As Short
        Public ReadOnly Property Value As Object

        Public Sub New(typeCode As Integer, value As Object)
            Me.TypeCode = CShort(typeCode)
            Me.Value = value
        End Sub
    End Structure

    Public Class ResultBuffer
        Implements IEnumerable(Of TypedValue), IDisposable

        Private ReadOnly values As List(Of TypedValue)

        Public Sub New(ParamArray values As TypedValue())
            Me.values = New List(Of TypedValue)(values)
        End Sub

        Public Function AsArray() As TypedValue()
            Return values.ToArray()
        End Function

        Public Function GetEnumerator() As IEnumerator(Of TypedValue) Implements IEnumerable(Of TypedValue).GetEnumerator
            Return values.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public MustInherit Class DBObject
        Implements IDisposable

        Friend Id As ObjectId
        Friend Owner As DBObject
        ' XData groups by application name; each group starts with its 1001 value.
        Private ReadOnly groups As New List(Of List(Of TypedValue))

        Public Property XData As ResultBuffer
            Get
                If groups.Count = 0 Then Return Nothing
                Return New ResultBuffer(groups.SelectMany(Function(g) g).ToArray())
            End Get
            Set(value As ResultBuffer)
                ' Application names are not checked against the RegAppTable here, while GstarCAD
                ' throws when the name in a 1001 value is not registered; any values before the
                ' first 1001 are dropped here.
                Dim group As List(Of TypedValue) = Nothing
                For Each tv As TypedValue In value
                    If tv.TypeCode = 1001 Then
                        groups.RemoveAll(Function(g) CStr(g(0).Value) = CStr(tv.Value))
                        group = New List(Of TypedValue)
                        groups.Add(group)
                    End If
                    If group IsNot Nothing Then group.Add(tv)
                Next
            End Set
        End Property

        Public Function GetXDataForApplication(applicationName As String) As ResultBuffer
            Dim group = groups.FirstOrDefault(Function(g) CStr(g(0).Value) = applicationName)
            Return If(group Is Nothing, Nothing, New ResultBuffer(group.ToArray()))
        End Function

        ''' <summary>
        ''' Empty in this stub, which does not track open modes, unlike GstarCAD, which turns a
        ''' read-open object into a write-open one; so an object upgraded here gets no undo snapshot
        ''' from Transaction.GetObject.
        ''' </summary>
        Public Sub UpgradeOpen()
        End Sub

        ''' <summary>A copy of this object's state, which Restore puts back.</summary>
        Friend Function Snapshot() As DBObject
            Return CType(MemberwiseClone(), DBObject)
        End Function

        Friend Sub Restore(state As DBObject)
            Dim kind As Type = [GetType]()
            Do While kind IsNot GetType(Object)
                For Each field In kind.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or
                                                 Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly)
                    field.SetValue(Me, field.GetValue(state))
                Next
                kind = kind.BaseType
            Loop
        End Sub

        Friend Function XDataText() As String
            Return String.Join("|", groups.SelectMany(Function(g) g).Select(Function(tv) Convert.ToString(tv.Value, CultureInfo.InvariantCulture)))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public MustInherit Class Entity
        Inherits DBObject

        Public Property Layer As String = "0"
        Public Property Visible As Boolean = True

        ''' <summary>Puts the entity on the current layer of the database that holds it (it is appended first).</summary>
        Public Sub SetDatabaseDefaults()
            SetDatabaseDefaults(Id.Database)
        End Sub

        ''' <summary>
        ''' Either overload sets only the layer in this stub; GstarCAD also takes the colour,
        ''' linetype and other defaults from the database.
        ''' </summary>
        Public Sub SetDatabaseDefaults(database As Database)
            Layer = CType(database.GetObject(database.Clayer), LayerTableRecord).Name
        End Sub

        ''' <summary>
        ''' Does nothing here for DBText and Line, which keep their points, unlike GstarCAD, which
        ''' transforms each entity's geometry.
        ''' </summary>
        Public Overridable Sub TransformBy(transform As Matrix3d)
        End Sub

        ''' <summary>One line: kind, layer, then what the kind has.</summary>
        Friend Function Describe() As String
            Dim text = Me.GetType().Name & " layer=" & Layer & Details()
            If Not Visible Then text &= " hidden"
            If XData IsNot Nothing Then text &= " xdata=" & XDataText()
            Return text
        End Function

        Protected MustOverride Function Details() As String

        Protected Shared Function Number(value As Double) As String
            Return value.ToString("0.####", CultureInfo.InvariantCulture)
        End Function
    End Class

    Public Class BlockReference
        Inherits Entity

        Public Property Position As Point3d
        Public Property Rotation As Double
        Public Property ScaleFactors As New Scale3d(1, 1, 1)
        Public ReadOnly Property BlockTableRecord As ObjectId

        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            Me.Position = position
            Me.BlockTableRecord = blockTableRecord
        End Sub

        ''' <summary>
        ''' Only the position moves here; a matrix that rotates or scales leaves Rotation and
        ''' ScaleFactors unchanged, unlike GstarCAD.
        ''' </summary>
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Position = transform.Apply(Position)
        End Sub

        Protected Overrides Function Details() As String
            Dim name = CType(BlockTableRecord.GetObject(OpenMode.ForRead), BlockTableRecord).Name
            Return " name=" & name & " position=" & Position.ToString() & " rotation=" & Number(Rotation) & " scale=" & ScaleFactors.ToString()
        End Function
    End Class

    Public Class DBText
        Inherits Entity

        Public Property AlignmentPoint As Point3d
        Public Property HorizontalMode As TextHorizontalMode
        Public Property VerticalMode As TextVerticalMode
        Public Property Rotation As Double
        Public Property Height As Double
        Public Property WidthFactor As Double = 1
        Public Property TextString As String = ""

        Protected Overrides Function Details() As String
            Return " point=" & AlignmentPoint.ToString() & " align=" & HorizontalMode.ToString() & "/" & VerticalMode.ToString() &
                " rotation=" & Number(Rotation) & " height=" & Number(Height) & " text=""" & TextString & """"
        End Function
    End Class

    Public Class Line
        Inherits Entity

        Private ReadOnly startPoint As Point3d
        Private ReadOnly endPoint As Point3d

        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
            startPoint = pointer1
            endPoint = pointer2
        End Sub

        Protected Overrides Function Details() As String
            Return " from=" & startPoint.ToString() & " to=" & endPoint.ToString()
        End Function
    End Class

    Public Class SymbolTableRecord
        Inherits DBObject

        Public Property Name As String = ""
    End Class

    Public Class LayerTableRecord
        Inherits SymbolTableRecord

        Public Property IsHidden As Boolean
        Public Property IsLocked As Boolean
        Public Property IsOff As Boolean
        Public Property IsFrozen As Boolean
        Public Property Color As Color
    End Class

    Public Class RegAppTableRecord
        Inherits SymbolTableRecord
    End Class

    ''' <summary>A block definition: the entities appended to it, in order.</summary>
    Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable(Of ObjectId)

        Public Shared ReadOnly ModelSpace As String = "*Model_Space"
        Friend ReadOnly Entities As New List(Of ObjectId)

        ''' <summary>
        ''' Nothing here checks that the entity is already in a database: appending it again gives
        ''' it a new id and keeps the old one in the record as well, where GstarCAD throws.
        ''' </summary>
        Public Function AppendEntity(entity As Entity) As ObjectId
            Dim database = Id.Database
            database.Add(entity, Me)
            Entities.Add(entity.Id)
            Return entity.Id
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return Entities.ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>Records by name, enumerated as ids.</summary>
    Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable(Of ObjectId)

        Friend ReadOnly Records As New List(Of ObjectId)

        Public Function Has(name As String) As Boolean
            Return Find(name) IsNot Nothing
        End Function

        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Dim record = Find(name)
                If record Is Nothing Then Throw New KeyNotFoundException(name)
                Return record.Id
            End Get
        End Property

        ''' <summary>
        ''' Duplicate names are accepted here, and the indexer then finds the first one, unlike
        ''' GstarCAD, which throws for a name that the table already has.
        ''' </summary>
        Public Function Add(record As SymbolTableRecord) As ObjectId
            Id.Database.Add(record, Me)
            Records.Add(record.Id)
            Return record.Id
        End Function

        Private Function Find(name As String) As SymbolTableRecord
            Return Records.Select(Function(r) CType(Id.Database.GetObject(r), SymbolTableRecord)).
                FirstOrDefault(Function(r) String.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return Records.ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class BlockTable
        Inherits SymbolTable
    End Class

    Public Class LayerTable
        Inherits SymbolTable
    End Class

    Public Class RegAppTable
        Inherits SymbolTable
    End Class

    Public NotInheritable Class SymbolUtilityServices
        Private Sub New()
        End Sub

        ''' <summary>The file name of an inserted drawing without folder and extension.</summary>
        Public Shared Function GetBlockNameFromInsertPathName(pathName As String) As String
            Return Path.GetFileNameWithoutExtension(pathName.Replace("\"c, "/"c))
        End Function
    End Class

    ''' <summary>A path to a picked entity: the ids from the outermost to the entity.</summary>
    Public Structure FullSubentityPath
        Private ReadOnly ids As ObjectId()

        Friend Sub New(ids As ObjectId())
            Me.ids = ids
        End Sub

        Public Function GetObjectIds() As ObjectId()
            Return ids
        End Function
    End Structure

    Public Class Transaction
        Implements IDisposable

        Private ReadOnly manager As TransactionManager
        Private ReadOnly added As New List(Of DBObject)
        ' Each object opened for write, with its state at that moment.
        Private ReadOnly opened As New Dictionary(Of DBObject, DBObject)
        Private ended As Boolean
        Private disposed As Boolean

        Friend Sub New(manager As TransactionManager)
            Me.manager = manager
        End Sub

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Dim obj As DBObject = id.GetObject(mode)
            If mode = OpenMode.ForWrite AndAlso Not opened.ContainsKey(obj) Then opened(obj) = obj.Snapshot()
            Return obj
        End Function

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If add Then added.Add(obj)
        End Sub

        ''' <summary>
        ''' Keeps what was added and changed and prints each added entity; a second call does nothing, and a call
        ''' after Dispose throws, as on a disposed object.
        ''' </summary>
        Public Sub Commit()
            If disposed Then Throw New ObjectDisposedException("Transaction")
            If ended Then Return
            ended = True
            manager.Open.Remove(Me)
            For Each entity In added.OfType(Of Entity)()
                Console.WriteLine(entity.Describe())
            Next
        End Sub

        ''' <summary>Without a Commit, takes what was added out of the database again and undoes the changes.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            disposed = True
            If ended Then Return
            ended = True
            manager.Open.Remove(Me)
            For Each obj In added
                obj.Id.Database.Remove(obj)
            Next
            For Each pair In opened
                pair.Key.Restore(pair.Value)
            Next
        End Sub
    End Class

    Public Class TransactionManager
        Friend ReadOnly Open As New List(Of Transaction)

        Public Function StartTransaction() As Transaction
            Dim transaction As New Transaction(Me)
            Open.Add(transaction)
            Return transaction
        End Function

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            Open.Last().AddNewlyCreatedDBObject(obj, add)
        End Sub
    End Class

    Public Class Database
        Implements IDisposable

        Private ReadOnly objects As New Dictionary(Of Long, DBObject)
        Private lastNumber As Long

        Public ReadOnly Property TransactionManager As New TransactionManager
        Public ReadOnly Property BlockTableId As ObjectId
        Public ReadOnly Property LayerTableId As ObjectId
        Public ReadOnly Property RegAppTableId As ObjectId
        Public ReadOnly Property CurrentSpaceId As ObjectId
        Public Property Clayer As ObjectId

        ''' <summary>A new drawing: model space, layer "0" (current) and an empty table of applications.</summary>
        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            BlockTableId = Add(New BlockTable(), Nothing)
            LayerTableId = Add(New LayerTable(), Nothing)
            RegAppTableId = Add(New RegAppTable(), Nothing)
            CurrentSpaceId = CType(GetObject(BlockTableId), BlockTable).Add(New BlockTableRecord With {.Name = BlockTableRecord.ModelSpace})
            Clayer = CType(GetObject(LayerTableId), LayerTable).Add(New LayerTableRecord With {.Name = "0"})
        End Sub

        Friend Function Add(obj As DBObject, owner As DBObject) As ObjectId
            lastNumber += 1
            obj.Id = New ObjectId(Me, lastNumber)
            obj.Owner = owner
            objects(lastNumber) = obj
            Return obj.Id
        End Function

        Friend Function GetObject(id As ObjectId) As DBObject
            Return objects(id.Number)
        End Function

        Friend Sub Remove(obj As DBObject)
            objects.Remove(obj.Id.Number)
            If TypeOf obj.Owner Is BlockTableRecord Then CType(obj.Owner, BlockTableRecord).Entities.Remove(obj.Id)
            If TypeOf obj.Owner Is SymbolTable Then CType(obj.Owner, SymbolTable).Records.Remove(obj.Id)
        End Sub

        ''' <summary>Throws when the file is missing; otherwise the drawing stays empty, as drawing content is not read here.</summary>
        Public Sub ReadDwgFile(fileName As String, fileSharing As FileShare, allowCPConversion As Boolean, password As String)
            If Not File.Exists(fileName) Then Throw New FileNotFoundException("Drawing not found", fileName)
        End Sub

        ''' <summary>
        ''' Makes block definition blockName from the source's model space, which is always empty here (see
        ''' ReadDwgFile); a definition of that name that is there already is kept.
        ''' </summary>
        Public Function Insert(blockName As String, dataBase As Database, preserveSourceDatabase As Boolean) As ObjectId
            Dim table = CType(GetObject(BlockTableId), BlockTable)
            If table.Has(blockName) Then Return table(blockName)
            Return table.Add(New BlockTableRecord With {.Name = blockName})
        End Function

        ''' <summary>There is no undo here, so there is nothing to turn off.</summary>
        Public Sub DisableUndoRecording(disable As Boolean)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
