' Looks up the pinyin readings of a single character in a table deserialized from an embedded
' resource, and tests whether any reading starts with or contains a query string. The table loads
' lazily on the first call to any public pinyin method, guarded by a shared flag. The
' character-based checks get their readings through the single-character lookup. All four public
' pinyin methods catch exceptions and answer Nothing or False instead. A separate digit parser in
' the amount-conversion class maps a character to an integer.
Imports ZENRILIN.神扩展
Imports ZENRILIN.神扩展.DORVAZO

Namespace ZENRILIN
    Partial Public Class 解析转换
        Partial Public Class 金额转换
            ''' <summary>
            ''' Matches the character's string form against ten cases, giving 0 through 9; a
            ''' character matching no case falls through and returns 0, the same as the first case,
            ''' so a 0 result cannot tell the two apart.
            ''' </summary>
            Private Shared Function ParseDigit(ByVal 字符 As Char) As Integer
                Dim 结果 As Integer = 0
                Select Case 字符.ToString
                    Case ""
                        结果 = 0
                    Case ""
                        结果 = 1
                    Case ""
                        结果 = 2
                    Case ""
                        结果 = 3
                    Case ""
                        结果 = 4
                    Case ""
                        结果 = 5
                    Case ""
                        结果 = 6
                    Case ""
                        结果 = 7
                    Case ""
                        结果 = 8
                    Case ""
                        结果 = 9
                End Select
                Return 结果
            End Function
        End Class

        Partial Public Class 字符与拼音
            ''' <summary>
            ''' Set after the first load attempt, whether or not it succeeded, so loading is
            ''' attempted at most once per process.
            ''' </summary>
            Private Shared IsLoaded As Boolean
            ''' <summary>
            ''' Maps each character key to an array of its pinyin readings; stays Nothing if
            ''' deserialization failed.
            ''' </summary>
            Private Shared PinyinTable As IniDictionary(Of String())

            Private Shared Sub LoadPinyinTable()
                Try
                    ' Any deserialization error is swallowed, leaving the table Nothing; later
                    ' lookups then throw inside their own Try and answer Nothing or False.
                    PinyinTable = ZENRILIN.神扩展.神扩展.反序列化_DS格式(Of IniDictionary(Of String()))(My.Resources.ABCMethod.拼音字符)
                Catch ex As Exception
                End Try
                IsLoaded = True
            End Sub

            '根据一个字符，返回它的拼音
            Public Shared Function 字符转拼音(字符 As Char) As String()
                Try
                    If Not IsLoaded Then
                        LoadPinyinTable()
                    End If
                    ' Takes an entry whose key name equals the character; a character with several
                    ' readings is expected to hold them all in one value array.
                    Dim 查找结果 = PinyinTable.其中一个(Function(a) a.键名称 = 字符)
                    ' A missing entry gives Nothing, as does any exception, so callers must check
                    ' for Nothing rather than for an empty array.
                    If ZENRILIN.神扩展.神扩展.不存在(查找结果) Then Return Nothing
                    Return 查找结果.值
                Catch ex As Exception
                    Return Nothing
                End Try
            End Function

            '判断一个字符的拼音是否以指定的拼音开头
            Public Shared Function 字符拼音以指定拼音开头(要判断的字符 As Char, 完整或部分拼音 As String) As Boolean
                Try
                    If Not IsLoaded Then
                        LoadPinyinTable()
                    End If
                    Dim 拼音 = 字符转拼音(要判断的字符)
                    ' Only the query is trimmed and lowered; readings are compared as stored. An
                    ' empty or all-space query becomes empty, and StartsWith of an empty string is
                    ' true, so any character with a reading matches.
                    Dim 完整或部分拼音小写 = 完整或部分拼音.Trim.ToLower
                    If 拼音 Is Nothing Then
                        Return False
                    ElseIf 拼音.Count = 0 Then
                        Return False
                    End If
                    For Each 单个拼音 As String In 拼音
                        If 单个拼音.StartsWith(完整或部分拼音小写) Then
                            Return True
                        End If
                    Next
                    Return False
                Catch ex As Exception
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Same prefix test as above, but on readings the caller already has, which avoids a
            ''' second table lookup per character.
            ''' </summary>
            Public Shared Function 拼音以指定拼音开头(要判断的拼音 As String(), 完整或部分拼音 As String) As Boolean
                Try
                    If Not IsLoaded Then
                        LoadPinyinTable()
                    End If
                    Dim 完整或部分拼音小写 = 完整或部分拼音.Trim.ToLower
                    If 要判断的拼音 Is Nothing Then
                        Return False
                    ElseIf 要判断的拼音.Count = 0 Then
                        Return False
                    End If
                    For Each 单个拼音 As String In 要判断的拼音
                        If 单个拼音.StartsWith(完整或部分拼音小写) Then
                            Return True
                        End If
                    Next
                    Return False
                Catch ex As Exception
                    Return False
                End Try
            End Function

            '判断一个字符的拼音是否包含指定拼音
            Public Shared Function 字符拼音包含指定拼音(要判断的字符 As Char, 完整或部分拼音 As String) As Boolean
                Try
                    If Not IsLoaded Then
                        LoadPinyinTable()
                    End If
                    Dim 拼音 = 字符转拼音(要判断的字符)
                    Dim 完整或部分拼音小写 = 完整或部分拼音.Trim.ToLower
                    If 拼音 Is Nothing Then
                        Return False
                    ElseIf 拼音.Count = 0 Then
                        Return False
                    End If
                    For Each 单个拼音 As String In 拼音
                        ' Substring match anywhere in a reading, so a query of "an" matches a
                        ' stored "zhang" as well as "an".
                        If 单个拼音.Contains(完整或部分拼音小写) Then
                            Return True
                        End If
                    Next
                    Return False
                Catch ex As Exception
                    Return False
                End Try
            End Function
        End Class
    End Class
End Namespace
