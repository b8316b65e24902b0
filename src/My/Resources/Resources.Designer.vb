Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("VelteVik.Dev.ERP.CBBZ.Resources", GetType(Resources).Assembly)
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
        
        Friend ReadOnly Property CB010E10_GetKeyCheck() As String
            Get
                Return ResourceManager.GetString("CB010E10_GetKeyCheck", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E10_Master() As String
            Get
                Return ResourceManager.GetString("CB010E10_Master", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E20_GetkeyCheck() As String
            Get
                Return ResourceManager.GetString("CB010E20_GetkeyCheck", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E20_Master() As String
            Get
                Return ResourceManager.GetString("CB010E20_Master", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E30_Master() As String
            Get
                Return ResourceManager.GetString("CB010E30_Master", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E40_Master() As String
            Get
                Return ResourceManager.GetString("CB010E40_Master", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E40_UPDATEAP100_CLOSE() As String
            Get
                Return ResourceManager.GetString("CB010E40_UPDATEAP100_CLOSE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E40_UPDATEAP100_PREDATE() As String
            Get
                Return ResourceManager.GetString("CB010E40_UPDATEAP100_PREDATE", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E40_UPDATEAP111() As String
            Get
                Return ResourceManager.GetString("CB010E40_UPDATEAP111", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E70_ChkFromToDate() As String
            Get
                Return ResourceManager.GetString("CB010E70_ChkFromToDate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E70_Select() As String
            Get
                Return ResourceManager.GetString("CB010E70_Select", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E80_ChkFromToDate() As String
            Get
                Return ResourceManager.GetString("CB010E80_ChkFromToDate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E80_GetMaxSeq() As String
            Get
                Return ResourceManager.GetString("CB010E80_GetMaxSeq", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E80_Select() As String
            Get
                Return ResourceManager.GetString("CB010E80_Select", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E80_Select1() As String
            Get
                Return ResourceManager.GetString("CB010E80_Select1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E81_ChkFromToDate() As String
            Get
                Return ResourceManager.GetString("CB010E81_ChkFromToDate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E81_GetMaxSeq() As String
            Get
                Return ResourceManager.GetString("CB010E81_GetMaxSeq", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E81_Select() As String
            Get
                Return ResourceManager.GetString("CB010E81_Select", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E82_ChkChangeYn() As String
            Get
                Return ResourceManager.GetString("CB010E82_ChkChangeYn", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E82_ChkFromToDate() As String
            Get
                Return ResourceManager.GetString("CB010E82_ChkFromToDate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E82_GetMaxSeq() As String
            Get
                Return ResourceManager.GetString("CB010E82_GetMaxSeq", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E82_Select() As String
            Get
                Return ResourceManager.GetString("CB010E82_Select", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CB010E90_Select() As String
            Get
                Return ResourceManager.GetString("CB010E90_Select", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SqlCB010E91() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("SqlCB010E91", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
    End Module
End Namespace
