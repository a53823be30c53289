' Declares an empty class marked serializable, compiled with strict type checking.
Option Strict On
Imports Microsoft.VisualBasic

Namespace ViewMAXConfig
    <Serializable()> _
    Public Class ConfigClass


    End Class

End Namespace
