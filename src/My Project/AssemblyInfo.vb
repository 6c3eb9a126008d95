Option Strict On
Option Explicit On

Imports RegistryCleaner
Imports System.Reflection
Imports System.Runtime.InteropServices

' 有关程序集的常规信息通过以下特性集
' 控制。更改这些特性值可修改
' 与程序集关联的信息
<Assembly: AssemblyTitle("")> 
<Assembly: AssemblyDescription("")> 
<Assembly: AssemblyCompany("ALLALIX")> 
<Assembly: AssemblyProduct("WAPH")> 
<Assembly: AssemblyCopyright("Apache Licence 2.0")> 
<Assembly: AssemblyTrademark("ALLALIX")> 

<Assembly: ComVisible(False)> 

' 如果此项目向 COM 公开，则下列 GUID 用于类型库的 ID
<Assembly: Guid("71c5e061-10b0-46c9-ad3b-a98bae9dc95c")> 

Namespace Global.A
    Class AssemblyInfoAttribute
        Inherits Attribute

        Sub New(str As String)

        End Sub
    End Class
End Namespace
