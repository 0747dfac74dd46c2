Namespace My.Resources

    Partial Friend Module Resources

        Friend ReadOnly Property str45031() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str45031", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str45032() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str45032", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str45033() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str45033", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str45034() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str45034", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str45035() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str45035", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str45036() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str45036", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str45037() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str45037", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str46() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str46", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str47() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str47", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str48() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str48", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str49() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str49", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str50() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str50", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5001() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5001", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5002() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5002", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5003() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5003", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5004() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5004", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5005() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5005", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5006() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5006", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5007() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5007", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5008() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5008", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5009() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5009", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5010() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5010", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5011() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5011", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5012() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5012", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5013() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5013", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5014() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5014", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5015() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5015", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5016() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5016", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5017() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5017", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5018() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5018", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5019() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5019", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5020() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5020", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5021() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5021", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5022() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5022", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5023() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5023", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5024() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5024", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5025() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5025", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5026() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5026", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5027() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5027", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5028() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5028", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5029() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5029", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5030() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5030", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5031() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5031", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5032() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5032", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5033() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5033", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5034() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5034", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5035() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5035", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5036() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5036", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str5037() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str5037", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str51() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str51", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str52() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str52", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str53() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str53", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str54() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str54", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str55() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str55", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str56() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str56", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str57() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str57", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str58() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str58", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str59() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str59", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str6() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str6", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str60() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str60", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str61() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str61", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str62() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str62", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str63() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str63", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str64() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str64", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str65() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str65", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str66() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str66", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str67() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str67", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str68() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str68", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str69() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str69", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str7() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str7", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str70() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str70", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str71() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str71", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str72() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str72", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str73() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str73", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str74() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str74", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str75() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str75", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str76() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str76", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str77() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str77", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str78() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str78", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str79() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str79", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str8() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str8", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str80() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str80", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str81() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str81", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str82() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str82", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str83() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str83", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str84() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str84", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str85() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str85", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str86() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str86", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str87() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str87", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str88() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str88", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str89() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str89", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str9() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str9", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str90() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str90", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str91() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str91", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str92() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str92", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str93() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str93", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str94() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str94", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str95() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str95", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str96() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str96", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str97() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str97", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str98() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str98", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str99() As String
            Get
                Return Global.AlriTo.My.Resources.Resources.ResourceManager.GetString("str99", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
