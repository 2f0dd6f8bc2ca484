' Declares an attribute for classes or assemblies, inherited, carrying one public string field.
Option Strict On

Namespace RustemSoft.Skater
<AttributeUsage(AttributeTargets.Class Or AttributeTargets.Assembly, Inherited:=True)> _
Public Class Skater_NET_Obfuscator_02052011215102
    Inherits Attribute
    Public ik As String
End Class
End Namespace
