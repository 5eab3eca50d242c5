' Declares one module-wide ResourceManager, Nothing until some caller assigns it.
Option Strict On
Option Explicit On

Imports System.Resources

Namespace CustomControls
Module modLocal
    Public IconResource As ResourceManager
End Module
End Namespace
