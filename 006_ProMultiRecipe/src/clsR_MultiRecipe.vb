' Reads multi-recipe records from a database through ADO, using the caller-supplied Con connection
' and TableName. The three list functions return every recipe table name, every ID and every Index
' value. To load one record, a caller first sets SerchID or SerchIndex and then calls RecipeRead,
' which copies the matching row into the private fields behind the read-only properties. Every
' returned list and both item arrays leave element 0 empty and start filling at 1. Con and
' TableName must be assigned before any query runs.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Public Class clsR_MultiRecipe
	
	Public Con As ADODB.Connection
	Public TableName As String
	
	''' <summary>
	''' Column expression spliced into RecipeRead's WHERE clause; only the two search setters assign
	''' it, with "ID" or "[Index]".
	''' </summary>
	Private mSerchKey As String 'ID ‚Ü‚½‚Í Index
	''' <summary>
	''' Value bound to RecipeRead's single parameter; it holds an Integer or a String depending on
	''' which search setter ran last.
	''' </summary>
	Private mSerchValue As Object
	
	Private mID_Renamed As Integer
	Private mIndex As String
	Private mTitle As String
	Private mToTextFile As String
	Private mFromTextFile As String
	Private mToImageFile As String
	''' <summary>
	''' Replaced by RecipeRead only when the fromImageFile column is not null.
	''' </summary>
	Private mFromImageFile() As Byte
	''' <summary>
	''' Number of columns beyond the fixed seven, set by RecipeRead; it sizes both item arrays.
	''' </summary>
	Private mRecipeItemCount As Short
	Private mRecipeItemName() As String 'ƒŒƒV[ƒuƒAƒCƒeƒ€–¼
	Private mRecipeItemValue() As Object 'ƒŒƒV[ƒuƒAƒCƒeƒ€’l(ValueŒ^‚È‚Ì‚Å'Object^‚Å‰¼‘z)

    ''' <summary>
    ''' ƒŒƒV[ƒuƒe[ƒuƒ‹–¼(ID)—ñ‹“
    ''' </summary>
    ''' <param name="SQLTimeout">(O) SQLƒ^ƒCƒ€ƒAƒEƒg“ú”</param>
    ''' <returns>ƒŒƒV[ƒuƒe[ƒuƒ‹–¼(ID)‚Ì”z—ñ</returns>
    ''' <remarks>Accessƒf[ƒ^ƒx[ƒX‚ÍƒTƒ|[ƒgˆÈŠO</remarks>
    Public Function GetRecipeTableList(ByRef SQLTimeout As Integer) As String()
        Dim Com As New ADODB.Command
        Dim RS As New ADODB.Recordset
        Dim i As Integer
        Dim RecipeTableName(0) As String

        On Error GoTo ERROR_

        With Com
            .ActiveConnection = Con
            .CommandType = ADODB.CommandTypeEnum.adCmdText
            ' Runs the sp_tables system procedure with a table-name pattern and owner 'dbo', so
            ' each result row describes one matching table and its name is read from TABLE_NAME.
            .CommandText = "sp_tables 'R_MultiRecipe_%' ,'dbo'"
            .CommandTimeout = SQLTimeout
        End With
        With RS
            .Open(Com, , ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
            ' The counter is incremented before each store, so the first name lands in element 1
            ' and element 0 stays empty. With three matching tables the result has length 4: a
            ' blank at 0 and names at 1..3. An empty result gives a one-element array.
            i = 0
            Do Until .EOF
                i = i + 1
                ReDim Preserve RecipeTableName(i)
                RecipeTableName(i) = CType(.Fields("TABLE_NAME").Value, String)
                Call .MoveNext()
            Loop
        End With

        Com = Nothing
        Call RS.Close()
        RS = Nothing

        ' Returning here skips the ERROR_ block, which only On Error reaches.
        Return CType(VB6.CopyArray(RecipeTableName), String())

' On failure the names gathered before the error are returned, with no error indication to the
' caller.
ERROR_:
        Com = Nothing
        If RS Is Nothing = False Then
            If RS.State <> 0 Then
                Call RS.Close()
            End If
            RS = Nothing
        End If
        Return CType(VB6.CopyArray(RecipeTableName), String())
    End Function

    ''' <summary>
    ''' ƒŒƒV[ƒuŒŸõŒ‹‰Ê—ñ‹“—p
    ''' </summary>
    ''' <remarks>Vˆ—’Ç‰Á</remarks>
    Public Function GetRecipeIdList(ByRef SQLTimeout As Integer) As Integer()
        Dim Com As New ADODB.Command
        Dim RS As New ADODB.Recordset
        Dim i As Integer
        Dim RecipeId_List(0) As Integer

        On Error GoTo ERROR_

        With Com
            .ActiveConnection = Con
            .CommandType = ADODB.CommandTypeEnum.adCmdText
            .CommandTimeout = SQLTimeout
            ' Closing brackets in TableName are doubled so the whole name stays one bracketed
            ' identifier; for example, a]b becomes [a]]b].
            .CommandText = "SELECT ID FROM [" & Replace(TableName, "]", "]]") & "]"
        End With
        With RS
            .Open(Com, , ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
            i = 0
            Do Until .EOF
                i = i + 1
                ReDim Preserve RecipeId_List(i)
                ' Uses the same 1-based fill as the table list, so RecipeId_List(0) stays 0.
                RecipeId_List(i) = CType(.Fields("ID").Value, Integer)
                Call .MoveNext()
            Loop
        End With

        Com = Nothing
        Call RS.Close()
        RS = Nothing

        Return CType(VB6.CopyArray(RecipeId_List), Integer())

ERROR_:
        Com = Nothing
        If RS Is Nothing = False Then
            If RS.State <> 0 Then
                Call RS.Close()
            End If
            RS = Nothing
        End If
        Return CType(VB6.CopyArray(RecipeId_List), Integer())
    End Function


    ''' <summary>
    ''' ƒŒƒV[ƒuŒŸõŒ‹‰Ê—ñ‹“—p
    ''' </summary>
    Public Function GetRecipeIndexList(ByRef SQLTimeout As Integer) As String()
        Dim Com As New ADODB.Command
        Dim RS As New ADODB.Recordset
        Dim i As Integer
        Dim RecipeIndex_List(0) As String

        On Error GoTo ERROR_

        With Com
            .ActiveConnection = Con
            .CommandType = ADODB.CommandTypeEnum.adCmdText
            .CommandTimeout = SQLTimeout
            .CommandText = "SELECT [Index] FROM [" & Replace(TableName, "]", "]]") & "]"
        End With
        With RS
            .Open(Com, , ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
            i = 0
            Do Until .EOF
                i = i + 1
                ReDim Preserve RecipeIndex_List(i)
                ' VarToStr turns a null Index into "" so that DBNull never reaches the String
                ' array.
                RecipeIndex_List(i) = VarToStr(.Fields("Index"))
                Call .MoveNext()
            Loop
        End With

        Com = Nothing
        Call RS.Close()
        RS = Nothing

        Return CType(VB6.CopyArray(RecipeIndex_List), String())

ERROR_:
        Com = Nothing
        If RS Is Nothing = False Then
            If RS.State <> 0 Then
                Call RS.Close()
            End If
            RS = Nothing
        End If
        Return CType(VB6.CopyArray(RecipeIndex_List), String())
    End Function

    ''' <summary>
    ''' ƒŒƒV[ƒuŒŸõ: ID
    ''' </summary>
    Public WriteOnly Property SerchID() As Integer
        Set(ByVal Data As Integer)
            ' Each search setter writes both the key and the value, so whichever setter ran last
            ' decides RecipeRead's query.
            mSerchKey = "ID"
            mSerchValue = Data
        End Set
    End Property

    ''' <summary>
    ''' ƒŒƒV[ƒuŒŸõ: ”Ô†
    ''' </summary>
    Public WriteOnly Property SerchIndex() As String
        Set(ByVal Data As String)
            mSerchKey = "[Index]"
            mSerchValue = Data
        End Set
    End Property


    Public ReadOnly Property ID() As Integer
        Get
            ID = mID_Renamed
        End Get
    End Property

    ''' <summary>
    ''' ƒŒƒV[ƒu”Ô†
    ''' </summary>
    Public ReadOnly Property Index() As String
        Get
            Index = mIndex
        End Get
    End Property
    Public ReadOnly Property Title() As String
        Get
            Title = mTitle
        End Get
    End Property
    Public ReadOnly Property toTextFile() As String
        Get
            toTextFile = mToTextFile
        End Get
    End Property
    Public ReadOnly Property fromTextFile() As String
        Get
            fromTextFile = mFromTextFile
        End Get
    End Property
    Public ReadOnly Property toImageFile() As String
        Get
            toImageFile = mToImageFile
        End Get
    End Property
    Public ReadOnly Property fromImageFile() As Byte()
        Get
            fromImageFile = CType(VB6.CopyArray(mFromImageFile), Byte())
        End Get
    End Property
    Public ReadOnly Property RecipeItemCount() As Short
        Get
            RecipeItemCount = mRecipeItemCount
        End Get
    End Property

    ''' <summary>
    ''' ƒŒƒV[ƒuƒAƒCƒeƒ€–¼
    ''' </summary>
    Default Public ReadOnly Property RecipeItemName(ByVal Index As Short) As String
        Get
            ' Default property: obj(i) is the name of item i, valid for 1..RecipeItemCount. Index
            ' 0 holds nothing, and indexes past the count raise an error.
            RecipeItemName = mRecipeItemName(Index)
        End Get
    End Property


    ''' <summary>
    ''' ƒŒƒV[ƒuƒAƒCƒeƒ€’l
    ''' </summary>
    Public ReadOnly Property RecipeItemValue(ByVal Index As Short) As Object
        Get
            RecipeItemValue = mRecipeItemValue(Index)
        End Get
    End Property

    ''' <summary>
    ''' Reads the recipe whose SerchID / SerchIndex matches. The columns after the first seven
    ''' (ID, Index, Title, toTextFile, fromTextFile, toImageFile, fromImageFile) are items 1..n.
    ''' </summary>
    Public Function RecipeRead(ByRef ErrMsg As String, ByRef SQLTimeout As Integer) As Short
        Dim Com As New ADODB.Command
        Dim RS As New ADODB.Recordset
        Dim i As Short

        On Error GoTo ERROR_
        ErrMsg = ""
        With Com
            .ActiveConnection = Con
            .CommandType = ADODB.CommandTypeEnum.adCmdText
            .CommandTimeout = SQLTimeout
            ' Only the value is passed as a parameter; the column comes from mSerchKey and the
            ' table name is bracket-escaped as in the list queries.
            .CommandText = "SELECT * FROM [" & Replace(TableName, "]", "]]") & "] WHERE " & mSerchKey & "=?"
            .Parameters(0).Value = mSerchValue
        End With
        RS.Open(Com, , ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        ' When no row matches, the recordset is closed and SetLastError receives the fixed code
        ' and the search value. The function returns -1 with ErrMsg left as "".
        If RS.EOF Then
            RS.Close()
            SetLastError(&HC0B0062F, CStr(mSerchValue))
            Return -1
        End If
        With RS.Fields
            mID_Renamed = .Item("ID").Value
            mIndex = VarToStr(.Item("Index"))
            mTitle = VarToStr(.Item("Title"))
            mToTextFile = VarToStr(.Item("toTextFile"))
            mFromTextFile = VarToStr(.Item("fromTextFile"))
            mToImageFile = VarToStr(.Item("toImageFile"))
            ' A null image leaves mFromImageFile as it was from any earlier read.
            If Not IsDBNull(.Item("fromImageFile").Value) Then mFromImageFile = .Item("fromImageFile").Value
            ' Everything after the first seven columns counts as an item; for example, a table
            ' with 10 columns yields 3 items.
            mRecipeItemCount = .Count - 7
            ReDim mRecipeItemName(mRecipeItemCount)
            ReDim mRecipeItemValue(mRecipeItemCount)
            ' Fields is zero-based, so i + 6 maps item 1 to field 7, the eighth column. In the
            ' 10-column example items 1..3 come from fields 7..9. This depends on the fixed
            ' columns coming first in the table.
            For i = 1 To mRecipeItemCount
                mRecipeItemName(i) = .Item(i + 6).Name
                mRecipeItemValue(i) = .Item(i + 6).Value
            Next
        End With
        RS.Close()
        Return 0

ERROR_:
        ' Any runtime error goes through this block: ErrMsg gets the error text, the recordset is
        ' closed if open, the same code goes to SetLastError, and the function returns -1.
        ErrMsg = Err.Description
        If RS.State <> 0 Then RS.Close()
        SetLastError(&HC0B0062F, ErrMsg)
        Return -1
    End Function

    ''' <summary>
    ''' ADOƒpƒ‰ƒ[ƒ^‚©‚ç’l‚ğ‚Æ‚èo‚·
    ''' </summary>
    ''' <param name="var">ADOƒI[ƒuƒWƒFƒNƒg</param>
    Private Function VarToStr(ByRef var As Object) As String
        ' var is a late-bound ADO Field; a null value becomes "" and anything else is converted to
        ' String.
        If IsDBNull(var.Value) = True Then
            Return ""
        Else
            Return CType(var.Value, String)
        End If
    End Function

End Class
