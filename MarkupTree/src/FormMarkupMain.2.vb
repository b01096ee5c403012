Option Strict On

Imports System.Drawing.Drawing2D

Partial Public Class FormMarkupMain
    Inherits System.Windows.Forms.Form

End Class
