Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("TexTra_PP.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property mes_0001() As String
            Get
                Return ResourceManager.GetString("mes_0001", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0002() As String
            Get
                Return ResourceManager.GetString("mes_0002", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0003() As String
            Get
                Return ResourceManager.GetString("mes_0003", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0004() As String
            Get
                Return ResourceManager.GetString("mes_0004", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0005() As String
            Get
                Return ResourceManager.GetString("mes_0005", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0006() As String
            Get
                Return ResourceManager.GetString("mes_0006", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0007() As String
            Get
                Return ResourceManager.GetString("mes_0007", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0008() As String
            Get
                Return ResourceManager.GetString("mes_0008", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0009() As String
            Get
                Return ResourceManager.GetString("mes_0009", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0010() As String
            Get
                Return ResourceManager.GetString("mes_0010", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0011() As String
            Get
                Return ResourceManager.GetString("mes_0011", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0012() As String
            Get
                Return ResourceManager.GetString("mes_0012", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0013() As String
            Get
                Return ResourceManager.GetString("mes_0013", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0014() As String
            Get
                Return ResourceManager.GetString("mes_0014", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0015() As String
            Get
                Return ResourceManager.GetString("mes_0015", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0016() As String
            Get
                Return ResourceManager.GetString("mes_0016", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0017() As String
            Get
                Return ResourceManager.GetString("mes_0017", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0018() As String
            Get
                Return ResourceManager.GetString("mes_0018", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0019() As String
            Get
                Return ResourceManager.GetString("mes_0019", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0020() As String
            Get
                Return ResourceManager.GetString("mes_0020", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0021() As String
            Get
                Return ResourceManager.GetString("mes_0021", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0022() As String
            Get
                Return ResourceManager.GetString("mes_0022", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0023() As String
            Get
                Return ResourceManager.GetString("mes_0023", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0024() As String
            Get
                Return ResourceManager.GetString("mes_0024", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0025() As String
            Get
                Return ResourceManager.GetString("mes_0025", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0026() As String
            Get
                Return ResourceManager.GetString("mes_0026", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0027() As String
            Get
                Return ResourceManager.GetString("mes_0027", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0028() As String
            Get
                Return ResourceManager.GetString("mes_0028", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0029() As String
            Get
                Return ResourceManager.GetString("mes_0029", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0030() As String
            Get
                Return ResourceManager.GetString("mes_0030", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0031() As String
            Get
                Return ResourceManager.GetString("mes_0031", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0032() As String
            Get
                Return ResourceManager.GetString("mes_0032", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0033() As String
            Get
                Return ResourceManager.GetString("mes_0033", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0034() As String
            Get
                Return ResourceManager.GetString("mes_0034", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0035() As String
            Get
                Return ResourceManager.GetString("mes_0035", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0036() As String
            Get
                Return ResourceManager.GetString("mes_0036", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0038() As String
            Get
                Return ResourceManager.GetString("mes_0038", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0039() As String
            Get
                Return ResourceManager.GetString("mes_0039", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0051() As String
            Get
                Return ResourceManager.GetString("mes_0051", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0052() As String
            Get
                Return ResourceManager.GetString("mes_0052", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0053() As String
            Get
                Return ResourceManager.GetString("mes_0053", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0054() As String
            Get
                Return ResourceManager.GetString("mes_0054", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0055() As String
            Get
                Return ResourceManager.GetString("mes_0055", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0056() As String
            Get
                Return ResourceManager.GetString("mes_0056", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0057() As String
            Get
                Return ResourceManager.GetString("mes_0057", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0058() As String
            Get
                Return ResourceManager.GetString("mes_0058", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0059() As String
            Get
                Return ResourceManager.GetString("mes_0059", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0060() As String
            Get
                Return ResourceManager.GetString("mes_0060", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0071() As String
            Get
                Return ResourceManager.GetString("mes_0071", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0072() As String
            Get
                Return ResourceManager.GetString("mes_0072", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0073() As String
            Get
                Return ResourceManager.GetString("mes_0073", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0074() As String
            Get
                Return ResourceManager.GetString("mes_0074", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0075() As String
            Get
                Return ResourceManager.GetString("mes_0075", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0076() As String
            Get
                Return ResourceManager.GetString("mes_0076", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0077() As String
            Get
                Return ResourceManager.GetString("mes_0077", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0078() As String
            Get
                Return ResourceManager.GetString("mes_0078", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0079() As String
            Get
                Return ResourceManager.GetString("mes_0079", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0080() As String
            Get
                Return ResourceManager.GetString("mes_0080", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0101() As String
            Get
                Return ResourceManager.GetString("mes_0101", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0102() As String
            Get
                Return ResourceManager.GetString("mes_0102", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0103() As String
            Get
                Return ResourceManager.GetString("mes_0103", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0104() As String
            Get
                Return ResourceManager.GetString("mes_0104", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0105() As String
            Get
                Return ResourceManager.GetString("mes_0105", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0106() As String
            Get
                Return ResourceManager.GetString("mes_0106", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0107() As String
            Get
                Return ResourceManager.GetString("mes_0107", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0108() As String
            Get
                Return ResourceManager.GetString("mes_0108", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0109() As String
            Get
                Return ResourceManager.GetString("mes_0109", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0110() As String
            Get
                Return ResourceManager.GetString("mes_0110", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0111() As String
            Get
                Return ResourceManager.GetString("mes_0111", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0112() As String
            Get
                Return ResourceManager.GetString("mes_0112", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0113() As String
            Get
                Return ResourceManager.GetString("mes_0113", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0114() As String
            Get
                Return ResourceManager.GetString("mes_0114", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0115() As String
            Get
                Return ResourceManager.GetString("mes_0115", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0116() As String
            Get
                Return ResourceManager.GetString("mes_0116", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0117() As String
            Get
                Return ResourceManager.GetString("mes_0117", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0118() As String
            Get
                Return ResourceManager.GetString("mes_0118", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0119() As String
            Get
                Return ResourceManager.GetString("mes_0119", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0120() As String
            Get
                Return ResourceManager.GetString("mes_0120", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0121() As String
            Get
                Return ResourceManager.GetString("mes_0121", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0122() As String
            Get
                Return ResourceManager.GetString("mes_0122", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0123() As String
            Get
                Return ResourceManager.GetString("mes_0123", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0124() As String
            Get
                Return ResourceManager.GetString("mes_0124", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0125() As String
            Get
                Return ResourceManager.GetString("mes_0125", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0126() As String
            Get
                Return ResourceManager.GetString("mes_0126", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0127() As String
            Get
                Return ResourceManager.GetString("mes_0127", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0128() As String
            Get
                Return ResourceManager.GetString("mes_0128", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0129() As String
            Get
                Return ResourceManager.GetString("mes_0129", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0130() As String
            Get
                Return ResourceManager.GetString("mes_0130", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0131() As String
            Get
                Return ResourceManager.GetString("mes_0131", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0132() As String
            Get
                Return ResourceManager.GetString("mes_0132", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0133() As String
            Get
                Return ResourceManager.GetString("mes_0133", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0134() As String
            Get
                Return ResourceManager.GetString("mes_0134", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0135() As String
            Get
                Return ResourceManager.GetString("mes_0135", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0136() As String
            Get
                Return ResourceManager.GetString("mes_0136", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0137() As String
            Get
                Return ResourceManager.GetString("mes_0137", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0138() As String
            Get
                Return ResourceManager.GetString("mes_0138", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0139() As String
            Get
                Return ResourceManager.GetString("mes_0139", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0140() As String
            Get
                Return ResourceManager.GetString("mes_0140", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0141() As String
            Get
                Return ResourceManager.GetString("mes_0141", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0142() As String
            Get
                Return ResourceManager.GetString("mes_0142", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0143() As String
            Get
                Return ResourceManager.GetString("mes_0143", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0144() As String
            Get
                Return ResourceManager.GetString("mes_0144", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0145() As String
            Get
                Return ResourceManager.GetString("mes_0145", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0301() As String
            Get
                Return ResourceManager.GetString("mes_0301", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0302() As String
            Get
                Return ResourceManager.GetString("mes_0302", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0303() As String
            Get
                Return ResourceManager.GetString("mes_0303", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0304() As String
            Get
                Return ResourceManager.GetString("mes_0304", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0305() As String
            Get
                Return ResourceManager.GetString("mes_0305", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0306() As String
            Get
                Return ResourceManager.GetString("mes_0306", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0307() As String
            Get
                Return ResourceManager.GetString("mes_0307", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0308() As String
            Get
                Return ResourceManager.GetString("mes_0308", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0309() As String
            Get
                Return ResourceManager.GetString("mes_0309", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0310() As String
            Get
                Return ResourceManager.GetString("mes_0310", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0311() As String
            Get
                Return ResourceManager.GetString("mes_0311", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0312() As String
            Get
                Return ResourceManager.GetString("mes_0312", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0313() As String
            Get
                Return ResourceManager.GetString("mes_0313", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0314() As String
            Get
                Return ResourceManager.GetString("mes_0314", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0315() As String
            Get
                Return ResourceManager.GetString("mes_0315", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0316() As String
            Get
                Return ResourceManager.GetString("mes_0316", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0401() As String
            Get
                Return ResourceManager.GetString("mes_0401", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0402() As String
            Get
                Return ResourceManager.GetString("mes_0402", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0403() As String
            Get
                Return ResourceManager.GetString("mes_0403", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0404() As String
            Get
                Return ResourceManager.GetString("mes_0404", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0405() As String
            Get
                Return ResourceManager.GetString("mes_0405", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0406() As String
            Get
                Return ResourceManager.GetString("mes_0406", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0407() As String
            Get
                Return ResourceManager.GetString("mes_0407", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0408() As String
            Get
                Return ResourceManager.GetString("mes_0408", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0409() As String
            Get
                Return ResourceManager.GetString("mes_0409", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0410() As String
            Get
                Return ResourceManager.GetString("mes_0410", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0411() As String
            Get
                Return ResourceManager.GetString("mes_0411", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0501() As String
            Get
                Return ResourceManager.GetString("mes_0501", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0502() As String
            Get
                Return ResourceManager.GetString("mes_0502", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0503() As String
            Get
                Return ResourceManager.GetString("mes_0503", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0504() As String
            Get
                Return ResourceManager.GetString("mes_0504", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0505() As String
            Get
                Return ResourceManager.GetString("mes_0505", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0601() As String
            Get
                Return ResourceManager.GetString("mes_0601", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0602() As String
            Get
                Return ResourceManager.GetString("mes_0602", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0701() As String
            Get
                Return ResourceManager.GetString("mes_0701", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0702() As String
            Get
                Return ResourceManager.GetString("mes_0702", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0703() As String
            Get
                Return ResourceManager.GetString("mes_0703", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0704() As String
            Get
                Return ResourceManager.GetString("mes_0704", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0705() As String
            Get
                Return ResourceManager.GetString("mes_0705", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0706() As String
            Get
                Return ResourceManager.GetString("mes_0706", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0707() As String
            Get
                Return ResourceManager.GetString("mes_0707", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0708() As String
            Get
                Return ResourceManager.GetString("mes_0708", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0801() As String
            Get
                Return ResourceManager.GetString("mes_0801", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0802() As String
            Get
                Return ResourceManager.GetString("mes_0802", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0803() As String
            Get
                Return ResourceManager.GetString("mes_0803", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0901() As String
            Get
                Return ResourceManager.GetString("mes_0901", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_0902() As String
            Get
                Return ResourceManager.GetString("mes_0902", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1001() As String
            Get
                Return ResourceManager.GetString("mes_1001", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1002() As String
            Get
                Return ResourceManager.GetString("mes_1002", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1101() As String
            Get
                Return ResourceManager.GetString("mes_1101", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1102() As String
            Get
                Return ResourceManager.GetString("mes_1102", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1103() As String
            Get
                Return ResourceManager.GetString("mes_1103", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1201() As String
            Get
                Return ResourceManager.GetString("mes_1201", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1202() As String
            Get
                Return ResourceManager.GetString("mes_1202", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1203() As String
            Get
                Return ResourceManager.GetString("mes_1203", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1204() As String
            Get
                Return ResourceManager.GetString("mes_1204", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1205() As String
            Get
                Return ResourceManager.GetString("mes_1205", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1206() As String
            Get
                Return ResourceManager.GetString("mes_1206", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1207() As String
            Get
                Return ResourceManager.GetString("mes_1207", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1208() As String
            Get
                Return ResourceManager.GetString("mes_1208", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1209() As String
            Get
                Return ResourceManager.GetString("mes_1209", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1210() As String
            Get
                Return ResourceManager.GetString("mes_1210", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1211() As String
            Get
                Return ResourceManager.GetString("mes_1211", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1212() As String
            Get
                Return ResourceManager.GetString("mes_1212", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1213() As String
            Get
                Return ResourceManager.GetString("mes_1213", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1214() As String
            Get
                Return ResourceManager.GetString("mes_1214", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1215() As String
            Get
                Return ResourceManager.GetString("mes_1215", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1216() As String
            Get
                Return ResourceManager.GetString("mes_1216", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1217() As String
            Get
                Return ResourceManager.GetString("mes_1217", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1218() As String
            Get
                Return ResourceManager.GetString("mes_1218", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1219() As String
            Get
                Return ResourceManager.GetString("mes_1219", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1220() As String
            Get
                Return ResourceManager.GetString("mes_1220", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1221() As String
            Get
                Return ResourceManager.GetString("mes_1221", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1222() As String
            Get
                Return ResourceManager.GetString("mes_1222", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1223() As String
            Get
                Return ResourceManager.GetString("mes_1223", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1224() As String
            Get
                Return ResourceManager.GetString("mes_1224", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1225() As String
            Get
                Return ResourceManager.GetString("mes_1225", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1226() As String
            Get
                Return ResourceManager.GetString("mes_1226", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1227() As String
            Get
                Return ResourceManager.GetString("mes_1227", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1228() As String
            Get
                Return ResourceManager.GetString("mes_1228", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1229() As String
            Get
                Return ResourceManager.GetString("mes_1229", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1301() As String
            Get
                Return ResourceManager.GetString("mes_1301", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1302() As String
            Get
                Return ResourceManager.GetString("mes_1302", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1303() As String
            Get
                Return ResourceManager.GetString("mes_1303", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1401() As String
            Get
                Return ResourceManager.GetString("mes_1401", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1402() As String
            Get
                Return ResourceManager.GetString("mes_1402", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1403() As String
            Get
                Return ResourceManager.GetString("mes_1403", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1404() As String
            Get
                Return ResourceManager.GetString("mes_1404", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1501() As String
            Get
                Return ResourceManager.GetString("mes_1501", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1502() As String
            Get
                Return ResourceManager.GetString("mes_1502", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1503() As String
            Get
                Return ResourceManager.GetString("mes_1503", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1504() As String
            Get
                Return ResourceManager.GetString("mes_1504", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1601() As String
            Get
                Return ResourceManager.GetString("mes_1601", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1602() As String
            Get
                Return ResourceManager.GetString("mes_1602", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1701() As String
            Get
                Return ResourceManager.GetString("mes_1701", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1702() As String
            Get
                Return ResourceManager.GetString("mes_1702", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1703() As String
            Get
                Return ResourceManager.GetString("mes_1703", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1704() As String
            Get
                Return ResourceManager.GetString("mes_1704", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1705() As String
            Get
                Return ResourceManager.GetString("mes_1705", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1706() As String
            Get
                Return ResourceManager.GetString("mes_1706", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1707() As String
            Get
                Return ResourceManager.GetString("mes_1707", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1708() As String
            Get
                Return ResourceManager.GetString("mes_1708", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1709() As String
            Get
                Return ResourceManager.GetString("mes_1709", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1710() As String
            Get
                Return ResourceManager.GetString("mes_1710", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1711() As String
            Get
                Return ResourceManager.GetString("mes_1711", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1712() As String
            Get
                Return ResourceManager.GetString("mes_1712", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1713() As String
            Get
                Return ResourceManager.GetString("mes_1713", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1801() As String
            Get
                Return ResourceManager.GetString("mes_1801", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1802() As String
            Get
                Return ResourceManager.GetString("mes_1802", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1803() As String
            Get
                Return ResourceManager.GetString("mes_1803", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1804() As String
            Get
                Return ResourceManager.GetString("mes_1804", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1805() As String
            Get
                Return ResourceManager.GetString("mes_1805", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1806() As String
            Get
                Return ResourceManager.GetString("mes_1806", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1807() As String
            Get
                Return ResourceManager.GetString("mes_1807", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1808() As String
            Get
                Return ResourceManager.GetString("mes_1808", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1809() As String
            Get
                Return ResourceManager.GetString("mes_1809", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1901() As String
            Get
                Return ResourceManager.GetString("mes_1901", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1902() As String
            Get
                Return ResourceManager.GetString("mes_1902", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1903() As String
            Get
                Return ResourceManager.GetString("mes_1903", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1904() As String
            Get
                Return ResourceManager.GetString("mes_1904", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1905() As String
            Get
                Return ResourceManager.GetString("mes_1905", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1906() As String
            Get
                Return ResourceManager.GetString("mes_1906", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1907() As String
            Get
                Return ResourceManager.GetString("mes_1907", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1908() As String
            Get
                Return ResourceManager.GetString("mes_1908", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1909() As String
            Get
                Return ResourceManager.GetString("mes_1909", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1910() As String
            Get
                Return ResourceManager.GetString("mes_1910", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1911() As String
            Get
                Return ResourceManager.GetString("mes_1911", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1912() As String
            Get
                Return ResourceManager.GetString("mes_1912", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1913() As String
            Get
                Return ResourceManager.GetString("mes_1913", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1914() As String
            Get
                Return ResourceManager.GetString("mes_1914", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1915() As String
            Get
                Return ResourceManager.GetString("mes_1915", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_1916() As String
            Get
                Return ResourceManager.GetString("mes_1916", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_2001() As String
            Get
                Return ResourceManager.GetString("mes_2001", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_2002() As String
            Get
                Return ResourceManager.GetString("mes_2002", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_2003() As String
            Get
                Return ResourceManager.GetString("mes_2003", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_2004() As String
            Get
                Return ResourceManager.GetString("mes_2004", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_2005() As String
            Get
                Return ResourceManager.GetString("mes_2005", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_2006() As String
            Get
                Return ResourceManager.GetString("mes_2006", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property mes_2007() As String
            Get
                Return ResourceManager.GetString("mes_2007", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property please_wait() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("please_wait", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TexTra_blue() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TexTra_blue", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TexTra_clear() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TexTra_clear", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property TexTra_clear_ico() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("TexTra_clear_ico", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TexTra_cyan() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TexTra_cyan", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TexTra_green() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TexTra_green", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TexTra_orange() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TexTra_orange", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TexTra_pink() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TexTra_pink", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TexTra_purple() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TexTra_purple", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TexTra_red() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TexTra_red", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TexTra_white() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TexTra_white", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property TexTra_white_ico() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("TexTra_white_ico", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TexTra_yellow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TexTra_yellow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ヘルプ() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ヘルプ", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property 停止ボタン() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("停止ボタン", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
