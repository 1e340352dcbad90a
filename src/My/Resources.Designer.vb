Option Strict On
Option Explicit On


Namespace My.Resources
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("PylReader.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property T3DBegin() As String
            Get
                Return ResourceManager.GetString("T3DBegin", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property T3DEnd() As String
            Get
                Return ResourceManager.GetString("T3DEnd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property T3DEmitterBegin() As String
            Get
                Return ResourceManager.GetString("T3DEmitterBegin", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property T3DEmitterEnd() As String
            Get
                Return ResourceManager.GetString("T3DEmitterEnd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property T3DLadderBegin() As String
            Get
                Return ResourceManager.GetString("T3DLadderBegin", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property T3DLadderEnd() As String
            Get
                Return ResourceManager.GetString("T3DLadderEnd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UnrealImportNotes() As String
            Get
                Return ResourceManager.GetString("UnrealImportNotes", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
