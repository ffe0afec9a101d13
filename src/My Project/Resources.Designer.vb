Namespace My.Resources

    '厳密に型指定されたリソース クラス: Resources.resx の文字列を読み込みます。
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ExcelRun.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property String1() As String
            Get
                Return ResourceManager.GetString("String1")
            End Get
        End Property

        Friend ReadOnly Property String2() As String
            Get
                Return ResourceManager.GetString("String2")
            End Get
        End Property

        Friend ReadOnly Property String3() As String
            Get
                Return ResourceManager.GetString("String3")
            End Get
        End Property

        Friend ReadOnly Property String4() As String
            Get
                Return ResourceManager.GetString("String4")
            End Get
        End Property

        Friend ReadOnly Property String5() As String
            Get
                Return ResourceManager.GetString("String5")
            End Get
        End Property

        Friend ReadOnly Property String6() As String
            Get
                Return ResourceManager.GetString("String6")
            End Get
        End Property

        Friend ReadOnly Property String7() As String
            Get
                Return ResourceManager.GetString("String7")
            End Get
        End Property

        Friend ReadOnly Property String8() As String
            Get
                Return ResourceManager.GetString("String8")
            End Get
        End Property

        Friend ReadOnly Property String9() As String
            Get
                Return ResourceManager.GetString("String9")
            End Get
        End Property

        Friend ReadOnly Property String10() As String
            Get
                Return ResourceManager.GetString("String10")
            End Get
        End Property

        Friend ReadOnly Property String11() As String
            Get
                Return ResourceManager.GetString("String11")
            End Get
        End Property

        Friend ReadOnly Property String12() As String
            Get
                Return ResourceManager.GetString("String12")
            End Get
        End Property

        Friend ReadOnly Property String13() As String
            Get
                Return ResourceManager.GetString("String13")
            End Get
        End Property

        Friend ReadOnly Property String14() As String
            Get
                Return ResourceManager.GetString("String14")
            End Get
        End Property

        Friend ReadOnly Property String15() As String
            Get
                Return ResourceManager.GetString("String15")
            End Get
        End Property

    End Module

End Namespace
