' Groups an add-in's Outlook form regions into read-only collections that can also be looked up by
' window. Indexing ThisFormRegionCollection with an explorer or inspector hands the window to
' Globals.ThisAddIn.GetFormRegions, which returns a WindowFormRegionCollection for it.
Option Strict On
Option Explicit On


<System.Diagnostics.DebuggerNonUserCode()> _
Friend NotInheritable Class ThisFormRegionCollection
    Inherits Microsoft.Office.Tools.Outlook.FormRegionReadOnlyCollection
    
    Public Sub New(ByVal list As System.Collections.Generic.IList(Of Microsoft.Office.Tools.Outlook.IFormRegion))
        MyBase.New(list)
    End Sub
    
    ''' <summary>
    ''' The two default properties are overloads told apart by parameter type, so
    ''' collection(explorer) and collection(inspector) both compile.
    ''' </summary>
    Friend Default ReadOnly Property Item(ByVal explorer As Microsoft.Office.Interop.Outlook.Explorer) As WindowFormRegionCollection
        Get
            ' The type argument fixes the result as WindowFormRegionCollection.
            Return Globals.ThisAddIn.GetFormRegions(Of WindowFormRegionCollection)(explorer)
        End Get
    End Property
    
    Friend Default ReadOnly Property Item(ByVal inspector As Microsoft.Office.Interop.Outlook.Inspector) As WindowFormRegionCollection
        Get
            Return Globals.ThisAddIn.GetFormRegions(Of WindowFormRegionCollection)(inspector)
        End Get
    End Property
End Class

<System.Diagnostics.DebuggerNonUserCode()> _
Friend NotInheritable Class WindowFormRegionCollection
    Inherits Microsoft.Office.Tools.Outlook.FormRegionReadOnlyCollection
    
    ''' <summary>
    ''' Calls only the base parameterless constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
End Class
