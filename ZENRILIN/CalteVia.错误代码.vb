' Defines the error codes for CalteVia, each paired with a Chinese message through a Description
' attribute that code can read by reflection. The numeric values come only from declaration order.
' A few messages carry placeholders that must be filled in before they are shown.
Imports System.Web.HttpUtility
Imports System.Web
Imports System.CodeDom.Compiler
Imports System.ComponentModel

Namespace ZENRILIN
Partial Public Class CalteVia

    ''' <summary>
    ''' No member has an explicit value, so CODE_0000 is 0, which is also the value of an unassigned
    ''' variable of this enum.
    ''' </summary>
    Public Enum 错误代码
        <Description("参数数量不匹配")>
        CODE_0000
        <Description("参数类型转换失败")>
        CODE_0001
        <Description("指定的API未开放")>
        CODE_0002
        <Description("发生了内部错误")>
        CODE_0003
        <Description("已限制该客户端类型对API的调用")>
        CODE_0004
        <Description("您的IP或IP段已在黑名单中")>
        CODE_0005
        <Description("已达到最大调用次数")>
        CODE_0006
        <Description("需要授权才可调用")>
        CODE_0007
        <Description("API库正在维护中， 暂停访问")>
        CODE_0008
        <Description("此API要求传递参数才可调用")>
        CODE_0009
        <Description("当有传递某个参数名称时， 所有参数均须带名称传递")>
        CODE_0010
        <Description("仅当数据类型为Byte数组或String类型时才可返回Base64文本")>
        CODE_0011
        <Description("仅当数据类型为Byte数组或String类型时才可返回文件下载类型")>
        CODE_0012
        <Description("仅当数据类型为Byte数组时才可返回图像类型")>
        CODE_0013
        <Description("身份或授权验证失败")>
        CODE_0014
        <Description("不能在一个CalteVia类中同时存在多个默认执行方法")>
        CODE_0015
        <Description("默认执行方法不应带有任何参数")>
        CODE_0016
        <Description("默认执行方法不应返回任何值")>
        CODE_0017
        <Description("循环执行的方法不应带有任何参数")>
        CODE_0018
        <Description("循环执行的方法不应返回任何值")>
        CODE_0019
        <Description("循环执行的参数不能叠加， 优先级 ：毫秒间隔>周期")>
        CODE_0020
        <Description("指定的方法未加入到循环执行列表")>
        CODE_0021
        <Description("调用频率受限")>
        CODE_0022
        ''' <summary>
        ''' The {0} slot expects the interval in seconds to be inserted, for example 5 gives
        ''' "本函数调用频率为5秒/次".
        ''' </summary>
        <Description("本函数调用频率为{0}秒/次")>
        CODE_0023
        <Description("程序内部错误导致无法生成首页")>
        CODE_0024
        ''' <summary>
        ''' %API% and CHAR(34) are literal tokens in this text, and nothing here replaces them.
        ''' </summary>
        <Description("CHAR(34)%API%CHAR(34)方法包含多个Byte数组参数，不受CalteVia支持")>
        CODE_0025
        <Description("CHAR(34)%API%CHAR(34)方法必须是带有返回值，否则客户端将无法收到任何响应，从而误认为服务端已失联")>
        CODE_0026
        <Description("->>CHAR(34)%API%CHAR(34)由于存在无法支持的错误而从API列表去除")>
        CODE_0027
        <Description("丢失令牌或令牌被破坏")>
        CODE_0028
        <Description("DS时效令牌无效")>
        CODE_0029
        <Description("用户名或密码错误")>
        CODE_0030
        <Description("DS密钥令牌无效")>
        CODE_0031
        ''' <summary>
        ''' By position this member is 32, which shifts CODE_0032 to 33 and CODE_0033 to 34.
        ''' Inserting or reordering members changes these numbers.
        ''' </summary>
        <Description("自定义错误")>
        CODE_XXXX
        <Description("访问权限不足")>
        CODE_0032
        <Description("属性只读")>
        CODE_0033
    End Enum
End Class
End Namespace
