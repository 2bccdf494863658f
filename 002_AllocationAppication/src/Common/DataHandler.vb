' A Hashtable whose keys have the form name[n], so one name holds a numbered list of values.
' SetValue and GetValue build that key. GetNum counts the entries of a name by cutting off the
' index. SearchKeyNumber, SearchValue, GetKey and GetValueByIndex work with positions in the
' Hashtable's enumeration order, which is not insertion order and can shift whenever entries are
' added or removed. GetNum, GetCount and Clear store error/error_code[0] = 99999 and the message
' before rethrowing.
Namespace Common

Public Class DataHandler

    Inherits Hashtable

    ' 初期処理
    Sub Initialize(ByVal init As Integer)

    End Sub

    ''' <summary>
    ''' SetValue("a", 2, v) stores under "a[2]" and replaces any earlier value there.
    ''' </summary>
    Public Sub SetValue(ByVal l_key As String, ByVal no As Long, ByVal l_value As Object)

        Try
            ' 既に登録済みがあるかを調べる
            If Contains(l_key & "[" & CStr(no) & "]") Then
                Item(l_key & "[" & CStr(no) & "]") = l_value
            Else
                Add(l_key & "[" & CStr(no) & "]", l_value)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Function GetValue(ByVal l_key As String, ByVal no As Long) As String
        Try
            ' The Hashtable indexer returns Nothing for a missing key, so an absent entry reads as
            ' "". Other values come back through CStr.
            If IsNothing(Item(l_key & "[" & CStr(no) & "]")) Then
                GetValue = ""
            Else
                GetValue = CStr(Item(l_key & "[" & CStr(no) & "]"))
            End If
        Catch ex As Exception
            GetValue = ""
        End Try
    End Function

    ''' <summary>
    ''' Compares against the full key, including its [n], so SearchKeyNumber("a[0]") matches and "a"
    ''' does not. The position holds only until the table changes.
    ''' </summary>
    Public Function SearchKeyNumber(ByVal l_key As String) As Long
        Dim strkey As Object
        ' Returns -1 when l_key is absent.
        Dim no As Long = -1

        SearchKeyNumber = -1
        Try
            For Each strkey In Keys
                no += 1
                If strkey.ToString.Equals(l_key) Then
                    SearchKeyNumber = no
                    Exit Function
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    Public Function SearchValue(ByVal l_key As String, ByVal l_value As Object) As Long
        Dim val As Object
        Dim no As Long = -1

        SearchValue = -1
        Try
            For Each val In Values
                no += 1
                If val.ToString.Equals(CStr(l_value)) Then
                    SearchValue = no
                    Exit Function
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' An out-of-range position gives "".
    ''' </summary>
    Public Function GetKey(ByVal no As Long) As String
        Dim strkey As Object
        Dim s_no As Long = -1

        GetKey = ""
        Try
            For Each strkey In Keys
                s_no += 1
                If s_no = no Then
                    GetKey = strkey.ToString
                    Exit Function
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    Public Function GetKeys(ByVal l_key As String) As ArrayList
        Dim strkey As Object
        Dim al As ArrayList = New ArrayList()

        Try
            For Each strkey In Keys
                ' A substring match anywhere in the key, so "a" also matches "ba[0]", and
                ' GetKeys("") returns every key.
                If InStr(strkey.ToString, l_key) Then
                    al.Add(strkey.ToString)
                End If
            Next
            GetKeys = al

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetValueByIndex(ByVal no As Long) As Object
        Dim strkey As Object
        Dim s_no As Long = -1
        For Each strkey In Keys
            s_no += 1
            If s_no = no Then
                If Not IsDBNull(Item(strkey.ToString)) And Not IsNothing(Item(strkey.ToString)) Then
                    GetValueByIndex = Item(strkey.ToString)
                Else
                    ' A Nothing or DBNull value is returned as "". A position past the end returns
                    ' Nothing.
                    GetValueByIndex = ""
                End If
                Exit Function
            End If
        Next
    End Function


    Public Function GetNum(ByVal l_key As String) As Long
        Dim strkey As Object
        Dim no_name As String
        Dim num As Long = 0
        Try
            For Each strkey In Keys
                ' Cuts the key before the first "[" that follows any "[attribute]" marker.
                ' "t/a[2]" gives "t/a", and "t[attribute]/a[1]" gives "t[attribute]/a". A key
                ' without "[" makes Substring throw.
                no_name = strkey.ToString.Substring(0, InStr(InStr(strkey.ToString, "[attribute]") + 1, strkey.ToString, "[") - 1)
                If l_key = no_name Then
                    num += 1
                End If
            Next
            GetNum = num
        Catch ex As Exception
            SetValue("error/error_code", 0, 99999)
            SetValue("error/error_message", 0, ex.Message)
            Throw ex
        End Try
    End Function


    Public Function GetCount() As Integer
        Try
            GetCount = Keys.Count
        Catch ex As Exception
            SetValue("error/error_code", 0, 99999)
            SetValue("error/error_message", 0, ex.Message)
            Throw ex
        End Try
    End Function

    Public Sub Clear(ByVal l_key As String)
        ' VB sizes the array as Keys.Count + 1, so its last slot stays Nothing and InStr returns 0
        ' for it. Copying the keys first lets Remove run without changing the collection being
        ' enumerated.
        Dim ar(Keys.Count) As String
        Dim i As Long = 0

        Try
            Keys.CopyTo(ar, 0)
            For i = 0 To ar.Length - 1
                ' A substring match, so Clear("") removes every key.
                If InStr(ar(i), l_key) > 0 Then
                    Remove(ar(i))
                End If
            Next
        Catch ex As Exception
            SetValue("error/error_code", 0, 99999)
            SetValue("error/error_message", 0, ex.Message)
            Throw ex
        End Try
    End Sub

End Class

End Namespace
