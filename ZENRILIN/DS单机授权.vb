Imports Microsoft.Win32

Namespace ZENRILIN
	Partial Public Class DS单机授权

		''' <summary>
		''' Reads the remaining days from the current license record; the popup thresholds and the
		''' exit-at-zero check in 啦_注册验证 compare against this same value.
		''' </summary>
		Public ReadOnly Property 授权剩余天数 As Integer
			Get
				Return 啦_主要信息.剩余天数
			End Get
		End Property


		''' <summary>
		''' The license record in effect; 啦_注册验证 replaces it with the stored registry copy when one
		''' exists and is not activated.
		''' </summary>
		Private 啦_主要信息 As DS单机授权验证
		''' <summary>
		''' The reference time for the background loop, set at construction and again when the loop
		''' is started.
		''' </summary>
		Private 啦_注册检查时间 As Date
		''' <summary>
		''' Holds a Boolean and ensures the background check is started at most once per instance.
		''' </summary>
		Private 啦_已激活 As Object
		''' <summary>
		''' Decides whether a validation that was not triggered by a click actually shows the
		''' dialog.
		''' </summary>
		Private 啦_弹窗频度 As 弹窗频度

		''' <summary>
		''' Finds the input's position in one array and returns the element at the same index in the
		''' other; if that gives an empty result it tries the reverse direction, and it returns an
		''' empty string when neither matches.
		''' </summary>
		Private Function 啦_读取要加密的注册表字符串(待加密 As String) As String

			Dim _inputKey As String = 待加密
			Dim _candidateKeysB As String() = New String() {CStr(1), CStr(2), CStr(3), CStr(4), CStr(5), CStr(6), CStr(7), CStr(8), CStr(9), CStr(0)}
			Dim _candidateKeysA As String() = New String() {"", "", "", "", "", "", "", "", "", ""}
			Dim _currentKey As String = ""

			神扩展.神扩展.遍历(Of String)(_candidateKeysB,
				Function(x As String, Index As Integer) As Boolean
					If x = _inputKey Then
						_currentKey = _candidateKeysA(Index)
						Return True
					Else
						Return False
					End If
				End Function)

			If Len(_currentKey) = 0 Then
				神扩展.神扩展.遍历(Of String)(_candidateKeysA,
					Function(x As String, Index As Integer) As Boolean
						If x = _inputKey Then
							_currentKey = _candidateKeysB(Index)
							Return True
						Else
							Return False
						End If
					End Function)

				If Len(_currentKey) = 0 Then
					Return ""
				End If
			End If

			Return _currentKey

		End Function


		''' <summary>
		''' Removes the software's subkey under HKCU\software\JiHMa if it exists; any exception is
		''' swallowed.
		''' </summary>
		Public Sub 清除注册表记录(ByVal 软件名称 As String)
			Try
				Dim A As RegistryKey = Registry.CurrentUser.OpenSubKey("software\JiHMa", True)
				If A IsNot Nothing Then
					If A.OpenSubKey(软件名称) Is Nothing Then
						A.Close()
					Else
						A.DeleteSubKey(软件名称)
					End If
				End If
			Catch ex As Exception
			End Try

		End Sub


		''' <summary>
		''' Stamps the write time, then serializes the record, passes it through 压缩加密, and stores it
		''' as binary value "Date" under HKCU\software\JiHMa\&lt;software name&gt;, creating keys as
		''' needed; on any exception the previous value stays.
		''' </summary>
		Friend Sub SaveLicenseToRegistry(ByVal 授权信息 As DS单机授权验证)
			Try
				授权信息.注册写入时间 = Now
				Dim A As RegistryKey = Registry.CurrentUser.OpenSubKey("software\JiHMa", True)
				If A Is Nothing Then
					A = Registry.CurrentUser.OpenSubKey("software", True).CreateSubKey("JiHMa")
				End If
				If A.OpenSubKey(授权信息.软件名称) Is Nothing Then
					A = A.CreateSubKey(授权信息.软件名称)
				Else
					A = A.OpenSubKey(授权信息.软件名称, True)
				End If

				Dim Byte1() As Byte = 神扩展.神扩展.压缩加密(Of Byte())(神扩展.神扩展.序列化成Bytes数组_DS格式(Of DS单机授权验证)(授权信息))
				A.SetValue("Date", Byte1)
			Catch ex As Exception
			End Try

		End Sub


		''' <summary>
		''' Reverses SaveLicenseToRegistry and returns Nothing when the key, subkey or value is
		''' missing or on any exception, which the caller treats as "no stored record".
		''' </summary>
		Private Function ReadRegisterInformation(ByVal 软件名称 As Object) As DS单机授权验证
			Try
				Dim _Key As RegistryKey
				_Key = Registry.CurrentUser.OpenSubKey("software\JiHMa", True)
				If _Key Is Nothing Then
					Return Nothing
				End If
				If _Key.OpenSubKey(CStr(软件名称)) Is Nothing Then
					Return Nothing
				End If
				_Key = _Key.OpenSubKey(CStr(软件名称))
				Dim Byte1() As Byte = CType(_Key.GetValue("Date", Nothing), Byte())
				If Byte1 Is Nothing Then
					Return Nothing
				End If
				Return 神扩展.神扩展.反序列化_DS格式(Of DS单机授权验证)(神扩展.神扩展.解压缩解密(Of Byte())(Byte1))
			Catch ex As Exception
				Return Nothing
			End Try

		End Function


		''' <summary>
		''' Loops with 延时(10000, False) between passes, stops once the record is gone or activated,
		''' and revalidates without a click when DateDiff in days from 啦_注册检查时间 exceeds 1, e.g. 2.
		''' </summary>
		Private Sub 啦_后台注册检查()
			Do
				神扩展.神扩展.延时(10000, False)

				If 神扩展.神扩展.不存在(Of DS单机授权验证)(啦_主要信息) Then Exit Do
				If 啦_主要信息.已激活 Then Exit Do

				Try
					If DateDiff(DateInterval.Day, 啦_注册检查时间, Now) > 1 Then
						Me.啦_注册验证(False)
					End If
				Catch ex As Exception
				End Try
			Loop

		End Sub


		''' <summary>
		''' Fills defaults, generates a machine code when ID is empty, then validates immediately,
		''' which may show the dialog or end the process before construction returns.
		''' </summary>
		Sub New(ByVal 默认可用天数 As Integer, ByVal 特征码英文字母 As String, Optional 激活弹窗频度 As 弹窗频度 = 弹窗频度.每次打开或次日弹出)
			啦_主要信息 = New DS单机授权验证
			啦_注册检查时间 = Date.Now
			Me.啦_已激活 = False
			Me.啦_弹窗频度 = 弹窗频度.每次打开或次日弹出
			Me.啦_主要信息.可用天数 = 默认可用天数
			Me.啦_主要信息.特征码 = 特征码英文字母
			If Len(Me.啦_主要信息.ID) = 0 Then Me.啦_主要信息.ID = Me.生成机器码()
			Me.啦_弹窗频度 = 激活弹窗频度
			Me.啦_注册验证(False)

		End Sub


		''' <summary>
		''' Also sets the software name, which selects the registry subkey used for reading and
		''' saving, and the extra message line.
		''' </summary>
		Sub New(ByVal 默认可用天数 As Integer, ByVal 特征码英文字母 As String, ByVal 软件名称 As String, ByVal 注册界面附加消息 As String, Optional 激活弹窗频度 As 弹窗频度 = 弹窗频度.每次打开或次日弹出)
			啦_主要信息 = New DS单机授权验证
			啦_注册检查时间 = Date.Now
			Me.啦_已激活 = False
			Me.啦_弹窗频度 = 弹窗频度.每次打开或次日弹出
			Me.啦_主要信息.可用天数 = 默认可用天数
			Me.啦_主要信息.软件名称 = 软件名称
			Me.啦_主要信息._注册消息行 = 注册界面附加消息
			Me.啦_主要信息.特征码 = 特征码英文字母
			If Len(Me.啦_主要信息.ID) = 0 Then Me.啦_主要信息.ID = Me.生成机器码()
			Me.啦_弹窗频度 = 激活弹窗频度
			Me.啦_注册验证(False)

		End Sub


		''' <summary>
		''' Passes True so the popup-frequency filter is skipped and the dialog always appears.
		''' </summary>
		Public Sub 显示授权激活窗口()

			Me.啦_注册验证(True)

		End Sub


		Private Sub 啦_注册验证(Optional ByVal IsByClick As Boolean = False)

			Try
				If Not 啦_主要信息.已激活 Then
					Dim G2 As DS单机授权验证 = ReadRegisterInformation(啦_主要信息.软件名称)

					' With no stored record the current one is written as the first record; an
					' activated stored record marks this one activated and returns without any
					' dialog.
					If 神扩展.神扩展.不存在(Of DS单机授权验证)(G2) Then
						SaveLicenseToRegistry(啦_主要信息)
					ElseIf G2.已激活 Then
						啦_主要信息.已激活 = True
						Exit Sub
					Else
						啦_主要信息 = G2
						' At day precision, if now is earlier than the write or grant time, or the
						' write time is earlier than the grant time, usable days are forced to 0.
						If 神扩展.神扩展.早于(Now, 啦_主要信息.注册写入时间, 神扩展.神扩展.时间比较精确度.日) OrElse
							神扩展.神扩展.早于(Now, 啦_主要信息.授权生成时间, 神扩展.神扩展.时间比较精确度.日) OrElse
							神扩展.神扩展.早于(啦_主要信息.注册写入时间, 啦_主要信息.授权生成时间, 神扩展.神扩展.时间比较精确度.日) Then
							啦_主要信息.可用天数 = 0
						End If
					End If
				Else
					Exit Sub
				End If
			Catch ex As Exception
			End Try


			' For example, with 仅在少余20天时弹出 and 25 days left the method returns silently, while 20
			' days shows the dialog; 每次打开或次日弹出 falls to Case Else and always shows it.
			If Not IsByClick Then
				Select Case 啦_弹窗频度
					Case 弹窗频度.仅在少余30天时弹出
						If 啦_主要信息.剩余天数 > 30 Then Exit Sub
					Case 弹窗频度.仅在少余20天时弹出
						If 啦_主要信息.剩余天数 > 20 Then Exit Sub
					Case 弹窗频度.仅在少余10天时弹出
						If 啦_主要信息.剩余天数 > 10 Then Exit Sub
					Case 弹窗频度.仅在剩余0天时弹出
						If 啦_主要信息.剩余天数 <> 0 Then Exit Sub
					Case Else
				End Select
			End If

			' The dialog works on the same record through LicenseData; on OK the grant time is
			' stamped and the record is saved.
			Dim 授权窗口 As New MainForm With {.LicenseData = 啦_主要信息}
			If 授权窗口.ShowDialog() = DialogResult.OK Then
				啦_主要信息.授权生成时间 = Now
				SaveLicenseToRegistry(啦_主要信息)
				If 啦_主要信息.已激活 Then
					MsgBox("", MsgBoxStyle.Information, Application.ProductName)
				Else
					MsgBox(String.Format("", 啦_主要信息.可用天数), MsgBoxStyle.Information, Application.ProductName)
				End If
			End If

			' Zero or negative remaining days end the process, whether or not the dialog was shown
			' or accepted.
			If 啦_主要信息.剩余天数 <= 0 Then
				Environment.Exit(0)
			End If

			' Starts the background loop only on the first validation that reaches here.
			If 啦_已激活 = False Then
				啦_已激活 = True
				啦_注册检查时间 = Now
				Task.Run(Sub() 啦_后台注册检查())
			End If

		End Sub


		Public Class 授权结果
			Public Property 可用天数 As UInteger
			Public Property 已激活 As Boolean
		End Class

		Public Enum 弹窗频度
			每次打开或次日弹出
			仅在少余30天时弹出
			仅在少余20天时弹出
			仅在少余10天时弹出
			仅在剩余0天时弹出
		End Enum


		Friend Class 算法
			Private Shared ReadOnly 索引表 As Object = "-7840-3155--6658-5178-7329-0221-0630-0200-6638-6355--3044-"
			Private Shared ReadOnly 激活标记表 As Object = "-8522272-2257042836-133324477925466424"

			''' <summary>
			''' Copies the flag and the integer of the first entry from 计算授权 into a 授权结果, or returns
			''' Nothing when that calculation fails.
			''' </summary>
			Public Shared Function ParseLicenseResult(ByVal 特殊表 As Object, ByVal 机器码 As Object, ByVal 每日密码 As Object, ByVal 搜索间隔 As Object) As 授权结果

				Dim A As 神扩展.DORVAZO.DualValueEntryCollection(Of Boolean, Integer) = 计算授权(CStr(机器码), CStr(特殊表), CStr(每日密码))
				If 神扩展.神扩展.不存在(Of 神扩展.DORVAZO.DualValueEntryCollection(Of Boolean, Integer))(A) Then
					Return Nothing
				Else
					Dim G As New 授权结果
					G.可用天数 = CUInt(A.键值列表(0).值2)
					G.已激活 = A.键值列表(0).值
					Return G

				End If


			End Function

			''' <summary>
			''' Every failed check and every exception yields Nothing, so a malformed input can
			''' never produce a partial result.
			''' </summary>
			Private Shared Function 计算授权(ByVal 机器码 As Object, ByVal 特殊表 As Object, ByVal 每日密码 As Object) As 神扩展.DORVAZO.DualValueEntryCollection(Of Boolean, Integer)
				Try
					Dim Z1 As String = CStr(机器码).Replace("-", "").ToUpper()

					' The machine code must be exactly 16 characters once dashes are removed.
					If Len(Z1) <> 16 Then Return Nothing
					' Base64-decodes the first 12 characters; characters 2–3 of the decoded text
					' must equal the last two characters of the code.
					If (Text.Encoding.UTF8.GetString(Convert.FromBase64String(Z1.Substring(0, Len(Z1) - 4))) & "").Substring(2, 2) <> Z1.Substring(Len(Z1) - 2) Then Return Nothing

					Dim Z2 As String = Text.Encoding.UTF8.GetString(Convert.FromBase64String(CStr(特殊表).Replace("-", "").Trim())) & ""

					' Characters 4–5 of the code are replaced in the template by characters 12–13
					' before the comparison.
					Dim Z3 As String = "MgPrto4@1928|447#$7277#".Replace(Z1.Substring(4, 2), Z1.Substring(Len(Z1) - 4, 2))

					If Z2 <> Z3 Then Return Nothing

					Dim Z4 As New List(Of String)

					' Indices 0, 4, 8 and 12 split the code into four 4-character groups, Z4(0) to
					' Z4(3).
					For index As Integer = 0 To Len(Z1) - 4 Step 4
						Z4.Add(Z1.Substring(index, 4))
					Next

					' The decoded daily password must equal the first group.
					If Text.Encoding.UTF8.GetString(Convert.FromBase64String(CStr(每日密码).Trim())) & "" <> Z4(0) Then Return Nothing

					Dim BB As String = String.Format("MgPrto4@1928|447#$7277#", Z4(2).Substring(3, 1), Z4(1).Substring(3, 1), Z4(1).Substring(2, 1), Z4(2).Substring(2, 1))
					BB = String.Format("MgPrto4@1928|447#$7277#", CStr(索引表).IndexOf(BB(2)), CStr(索引表).IndexOf(BB(3)), CStr(索引表).IndexOf(BB(0)), CStr(索引表).IndexOf(BB(1)))

					' The hexadecimal string becomes the day count, e.g. "1E" gives 30.
					Dim i As Integer = Convert.ToInt32(BB, 16)
					' Activation is true when the second character of the third group occurs in
					' 激活标记表.
					Dim Flag As Boolean = CStr(激活标记表).IndexOf(Z4(2).Substring(1, 1)) >= 0

					Dim Bb1 As New 神扩展.DORVAZO.DualValueEntryCollection(Of Boolean, Integer)

					Bb1.添加(Flag, i)

					Return Bb1

				Catch ex As Exception
					Return Nothing
				End Try

			End Function

			''' <summary>
			''' Treats e as one hex digit and returns the character of XXX at that index, e.g. 'A'
			''' picks index 10.
			''' </summary>
			Private Shared Function 取字符(ByVal XXX As Object, ByVal e As Char) As Char
				Dim Xa As Integer = Convert.ToInt32(CStr(e), 16)

				Return CChar(CStr(XXX).Substring(Xa, 1))
			End Function
		End Class

	End Class
End Namespace
