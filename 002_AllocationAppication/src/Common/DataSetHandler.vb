' Extends DataHandler to move its name[n] entries between handlers and into ADO.NET tables.
' GetDataHandler copies entries to or from a plain DataHandler by splitting each key into name and
' index with GetNo. GetDataSet builds one table from a description stored under a key. Column
' names are listed at key/attribute[i] and column types at key/attribute_type[i]. Cell values come
' from key/<column>[row]. GetDataTable and GetDataView wrap that result. GetKeySet lists the short
' names of keys that have at most one "/" and end in [0].
Imports System.Data.SqlClient
Namespace Common

Public Class DataSetHandler
    Inherits AllocationAppication.Common.DataHandler

    ''' <summary>
    ''' Get returns a copy. Set merges the given entries into this handler and leaves existing ones
    ''' in place.
    ''' </summary>
    Public Property GetDataHandler() As AllocationAppication.Common.DataHandler
        Get
            Dim data_handler As AllocationAppication.Common.DataHandler
            Dim each_key As String
            Dim no As Long
            data_handler = New AllocationAppication.Common.DataHandler

            For Each each_key In GetKeys("")
                no = GetNo(each_key)
                ' For "t/a[2]", GetNo gives 2 and the name becomes "t/a".
                each_key = Mid(each_key, 1, InStr(each_key, "[" & CStr(no) & "]") - 1)
                data_handler.SetValue(each_key, no, GetValue(each_key, no))
            Next

            Return data_handler
        End Get
        Set(ByVal value As AllocationAppication.Common.DataHandler)
            Dim each_key As String
            Dim no As Long
            For Each each_key In value.GetKeys("")
                no = GetNo(each_key)
                each_key = Mid(each_key, 1, InStr(each_key, "[" & CStr(no) & "]") - 1)
                SetValue(each_key, no, value.GetValue(each_key, no))
            Next
        End Set
    End Property

    Private Function GetNo(ByVal key As String) As Long
        Dim no_str As String
        If InStr(key, "[attribute]") > 0 Then
            ' Removes the "[attribute]" marker so that the first bracket pair left is the index.
            ' "t[attribute]/x[4]" becomes "t/x[4]", which gives 4. A non-numeric index gives 0.
            key = Mid(key, 1, InStr(key, "[attribute]") - 1) + Mid(key, InStr(key, "[attribute]") + "[attribute]".Length)
        End If

        no_str = Mid(key, InStr(key, "[") + 1, InStr(key, "]") - (InStr(key, "[") + 1))
        If IsNumeric(no_str) Then
            Return CLng(no_str)
        Else
            Return 0L
        End If
    End Function

    Public Function GetDataTable(ByVal key As String) As DataTable
        Dim data_table As DataTable
        ' Item(0) always exists, because GetDataSet adds exactly one table.
        data_table = GetDataSet(key).Tables.Item(0)
        Return data_table
    End Function

    Public Function GetDataView(ByVal key As String) As DataView
        Dim data_view As DataView
        Dim data_table As DataTable
        data_table = GetDataTable(key)
        data_view = New DataView(data_table)
        Return data_view
    End Function

    Public Function GetDataSet(ByVal key As String) As DataSet
        Dim i As Integer
        Dim no As Long
        Dim rows As Long = 0
        Dim value As Object
        Dim value_str As String
        Dim temp As String
        Dim data_set As DataSet = New DataSet
        Dim data_row As DataRow
        Dim data_table As DataTable = New DataTable
        Dim temp_type As Type

        ' keyから列数を取得する
        For i = 0 To GetNum(key & "/attribute") - 1
            temp = GetValue(key & "/attribute", i)
            Try
                ' An attribute_type of Int32 resolves to System.Int32. If adding the typed column
                ' throws, the column falls back to String.
                temp_type = System.Type.GetType("System." & Trim(GetValue(key & "/attribute_type", i)))
                data_table.Columns.Add(temp, temp_type)
            Catch ex As Exception
                ' 型指定がうまく行かない場合はstringで受ける
                data_table.Columns.Add(temp, GetType(String))
            End Try
        Next

        ' keyから行数を取得する
        rows = GetNum(key & "/" & GetValue(key & "/attribute", 0))

        For no = 0 To rows - 1
            data_row = data_table.NewRow
            For i = 0 To data_table.Columns.Count - 1
                value_str = GetValue(key & "/" & data_table.Columns.Item(i).ColumnName, no)
                ' An empty string becomes DBNull so that typed columns accept missing values.
                If value_str = "" Then
                    value = DBNull.Value
                Else
                    value = value_str
                End If
                data_row.Item(i) = value
            Next
            data_table.Rows.Add(data_row)
        Next

        data_set.Tables.Add(data_table)
        Return data_set
    End Function

    Public Function GetKeySet(ByVal key As String) As ArrayList
        Dim no As Long
        Dim each_key As String
        Dim key_set As ArrayList = New ArrayList


        For no = 0 To GetCount() - 1
            each_key = GetKey(no)
            If InStr(each_key, key) <> 0 Then
                each_key = GetFirstKey(each_key)
                If Not each_key.Equals("") Then
                    key_set.Add(each_key)
                End If
            End If
        Next

        GetKeySet = key_set

    End Function


    ''' <summary>
    ''' Keys with more than one "/" give "", so "t/x/a[0]" is skipped, while "t/a[0]" and "a[0]"
    ''' both give "a". Keys under different prefixes can therefore add the same name twice.
    ''' </summary>
    Private Function GetFirstKey(ByVal key As String) As String
        Dim key_array() As String

        key_array = key.Split("/")
        If key_array.Length > 2 Then
            GetFirstKey = ""
        Else
            If InStr(key_array(key_array.Length - 1), "[0]") <> 0 Then

                GetFirstKey = Strings.Left(key_array(key_array.Length - 1), InStr(key_array(key_array.Length - 1), "[0]") - 1)
            Else
                GetFirstKey = ""
            End If
        End If

    End Function

End Class

End Namespace
