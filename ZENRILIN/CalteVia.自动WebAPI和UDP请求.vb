' Scans the properties of each host object from AutoPropertyItemsReader and, for any property
' marked with a 自动WebAPI attribute, fills that attribute with the host, the property, a category
' and flags from the access and token attributes, then adds it to AutoWebApis. While _isListening
' is True, received UDP data becomes text and is split into a host name and member name. Those
' names are resolved through AutoPropertyValueReader, and a string or byte result is sent back to
' the same client and channel.
Imports System.Reflection

Namespace ZENRILIN
Partial Public Class CalteVia

	Private Sub RegisterWebApis()

		Try

			' Each item is a pair whose 值 is the host name and 值2 the host object.
			For Each 一对流程 In AutoPropertyItemsReader.Invoke(AutoPropertyApiReader.Invoke(Me, AutoPropertyApiReader.AutoPropertyApi), AutoPropertyItemsReader.Items)

				Dim 流程 As Object = 一对流程.值2

				' Public, non-public, instance and static properties are all scanned, so
				' visibility does not stop registration.
				For Each 方法信息 As PropertyInfo In 流程.GetType.GetProperties(BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)

					Try

						' Only the first 自动WebAPI attribute is used. If one property throws, the
						' error is swallowed and scanning continues.
						Dim 自动WebAPI特性组 As 自动WebAPI() = CType(方法信息.GetCustomAttributes(GetType(自动WebAPI), True), 自动WebAPI())

						If 自动WebAPI特性组 IsNot Nothing AndAlso 自动WebAPI特性组.Length <> 0 Then

							Dim 自动WebAPI特性 As 自动WebAPI = 自动WebAPI特性组(0)

							With 自动WebAPI特性

								.HostObject = 流程
								.TargetProperty = 方法信息
								.宿主对象名称 = 一对流程.值
								' The category joins the decoded prefix, host name and property
								' name with nothing between them.
								.Category = IntConstOps.DecodeString(3534, IntConstOps.Table) & .宿主对象名称 & 方法信息.Name

								' If reading these attributes fails, the error is reported, but
								' the attribute is still added below with the fields set so far.
								Try

									Dim 访问权限特性组 As 访问权限() = CType(方法信息.GetCustomAttributes(GetType(访问权限), True), 访问权限())

									If 访问权限特性组 IsNot Nothing AndAlso 访问权限特性组.Length <> 0 Then
										Dim 访问权限特性 As 访问权限 = 访问权限特性组(0)
										.MinLength = 访问权限特性._accessLevel
										.IsNullable = True
									End If

									Dim 特定访问权限特性组 As 特定访问权限() = CType(方法信息.GetCustomAttributes(GetType(特定访问权限), True), 特定访问权限())

									If 特定访问权限特性组 IsNot Nothing AndAlso 特定访问权限特性组.Length <> 0 Then
										Dim 特定访问权限特性 As 特定访问权限 = 特定访问权限特性组(0)
										.MaxLength = 特定访问权限特性._specificAccessLevel
										.IsIndexed = True
									End If

									Dim 身份验证特性组 As 身份验证() = CType(方法信息.GetCustomAttributes(GetType(身份验证), True), 身份验证())

									If 身份验证特性组 IsNot Nothing AndAlso 身份验证特性组.Length <> 0 Then
										.IsSerialized = True
									End If

									Dim 令牌特性组 As Object() = 方法信息.GetCustomAttributes(GetType(令牌系统.验证令牌), True)

									If 令牌特性组 IsNot Nothing AndAlso 令牌特性组.Length <> 0 Then
										' A token type of 0 sets IsRequired and DS密钥令牌 sets
										' IsCached; any other type changes nothing.
										For Each 令牌特性 As 令牌系统.验证令牌 In 令牌特性组
											Select Case 令牌特性._tokenType
												Case 0
													.IsRequired = True
												Case 令牌系统.令牌类型.DS密钥令牌
													.IsCached = True
											End Select
										Next
									End If

								Catch ex As Exception

									ErrorReporter.Invoke(ex.Message, "", IntConstOps.DecodeString(572, IntConstOps.Table), Nothing, ErrorReporter.DebugOutput)

								End Try

							End With

							AutoWebApisReader.Invoke(Me, AutoWebApisReader.AutoWebApis).Add(自动WebAPI特性)

						End If

					Catch ex As Exception

					End Try

				Next

			Next

		Catch ex As Exception

		End Try

	End Sub

	Private Sub 处理API请求(ByVal 请求数据 As Byte(), ByVal 客户端标识 As String, 通道编号 As Integer) Handles UDP.收到数据

		' If not listening, received data gets no reply.
		If Me._isListening = True Then

			Try

				Dim 请求文本 As String = RequestTexts.Invoke(RequestBytesFilter.Invoke(请求数据, RequestBytesFilter.PassThrough), RequestTexts.BytesAsText)
				Dim 宿主对象名称 As String
				Dim 方法名称 As String = Nothing

				' Without the separator, the whole text is the host name and 方法名称 stays Nothing.
				If SeparatorFinder.Invoke(请求文本, IntConstOps.DecodeString(1128, IntConstOps.Table), True, SeparatorFinder.Contains) Then
					宿主对象名称 = SeparatorSplitter.Invoke(请求文本, IntConstOps.DecodeString(1128, IntConstOps.Table), SeparatorSplitter.Before)
					方法名称 = SeparatorSplitter.Invoke(请求文本, IntConstOps.DecodeString(1128, IntConstOps.Table), SeparatorSplitter.After)
				Else
					宿主对象名称 = 请求文本
				End If

				Dim 对象实例 As Object = AutoPropertyValueReader.Invoke(Me, 宿主对象名称, 方法名称, AutoPropertyValueReader.ReadValue)

				' A Nothing result sends no reply.
				If 对象实例 IsNot Nothing Then

					If TypeOf 对象实例 Is String Then
						UdpReplySender.Invoke(UdpReader.Invoke(Me, UdpReader.GetUdp), TextEncoder.Invoke(RequestTexts.Invoke(对象实例, RequestTexts.ValueAsText), TextEncoder.GetBytes), 客户端标识, 通道编号, UdpReplySender.Send)
					Else
						' Any non-string result is cast to Byte(); any other type throws into the
						' catch below.
						UdpReplySender.Invoke(UdpReader.Invoke(Me, UdpReader.GetUdp), CType(对象实例, Byte()), 客户端标识, 通道编号, UdpReplySender.Send)
					End If

				End If

			Catch ex As Exception

				' Both the message and the full exception text are reported, and the client gets
				' no reply.
				ErrorReporter.Invoke(ex.Message, "", IntConstOps.DecodeString(572, IntConstOps.Table), Nothing, ErrorReporter.DebugOutput)
				ErrorReporter.Invoke(RequestTexts.Invoke(ex, RequestTexts.ExceptionText), "", IntConstOps.DecodeString(572, IntConstOps.Table), Nothing, ErrorReporter.DebugOutput)

			End Try

		End If

	End Sub

End Class
End Namespace
