Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Public Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ParameterConverter.Resources", GetType(Resources).Assembly)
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
        Public Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to 値一致.
        '''</summary>
        Public ReadOnly Property A4ParamFile_GetParamValue_Difference() As String
            Get
                Return ResourceManager.GetString("A4ParamFile_GetParamValue_Difference", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to パラメータがありません.
        '''</summary>
        Public ReadOnly Property A4ParamFile_GetParamValue_NotFound() As String
            Get
                Return ResourceManager.GetString("A4ParamFile_GetParamValue_NotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to 変換元データが存在しません.
        '''</summary>
        Public ReadOnly Property A5ParamFile_GetParamValue_Nothing() As String
            Get
                Return ResourceManager.GetString("A5ParamFile_GetParamValue_Nothing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to !!上限クランプ[{0}][{1}]：設定値 = {2}.
        '''</summary>
        Public ReadOnly Property A5ParamFile_SetData_Msg1() As String
            Get
                Return ResourceManager.GetString("A5ParamFile_SetData_Msg1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to !!下限クランプ[{0}][{1}]：設定値 = {2}.
        '''</summary>
        Public ReadOnly Property A5ParamFile_SetData_Msg2() As String
            Get
                Return ResourceManager.GetString("A5ParamFile_SetData_Msg2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to _defがNothingです 　ClassNo:{0} No:{1} 　クラス名：{2} パラメータ名：{3}.
        '''</summary>
        Public ReadOnly Property Def_Nothing_Msg() As String
            Get
                Return ResourceManager.GetString("Def_Nothing_Msg", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to パラメータ[{0}]のエンコーダ選択はコンボボックス形式ではありません ClassNo:{1}-No:{2} 種類：{3} 設定値：{4} 新定義該当：{5}.
        '''</summary>
        Public ReadOnly Property Enc_Dir() As String
            Get
                Return ResourceManager.GetString("Enc_Dir", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to class.
        '''</summary>
        Public ReadOnly Property Header_Class() As String
            Get
                Return ResourceManager.GetString("Header_Class", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No.
        '''</summary>
        Public ReadOnly Property Header_No() As String
            Get
                Return ResourceManager.GetString("Header_No", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to help file can not open.
        '''</summary>
        Public ReadOnly Property HelpFileCantOpen() As String
            Get
                Return ResourceManager.GetString("HelpFileCantOpen", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to パラメータ変換.chm.
        '''</summary>
        Public ReadOnly Property HelpFilePath() As String
            Get
                Return ResourceManager.GetString("HelpFilePath", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to A4_DEFファイル|*.def.
        '''</summary>
        Public ReadOnly Property OpenFileDialog_A4Filter() As String
            Get
                Return ResourceManager.GetString("OpenFileDialog_A4Filter", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to A5_FINパラメータファイル|*.fin.
        '''</summary>
        Public ReadOnly Property OpenFileDialog_A5Filter() As String
            Get
                Return ResourceManager.GetString("OpenFileDialog_A5Filter", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to パラメータ変換中.
        '''</summary>
        Public ReadOnly Property Status_Convert() As String
            Get
                Return ResourceManager.GetString("Status_Convert", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to パラメータ変換完了.
        '''</summary>
        Public ReadOnly Property Status_End() As String
            Get
                Return ResourceManager.GetString("Status_End", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to パラメータ読込中....
        '''</summary>
        Public ReadOnly Property Status_Read() As String
            Get
                Return ResourceManager.GetString("Status_Read", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to パラメータ保存中....
        '''</summary>
        Public ReadOnly Property Status_Save() As String
            Get
                Return ResourceManager.GetString("Status_Save", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
