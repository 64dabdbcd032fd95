' Adds a DoubleBuffered extension to DataGridView. Reflection sets the grid's DoubleBuffered
' property, which is not public, hence the NonPublic binding flag.
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Module ExtensionMethods

    <Extension()>
    Public Sub DoubleBuffered(ByVal dgv As DataGridView, ByVal setting As Boolean)
        Dim dgvType As Type = dgv.[GetType]()
        Dim pi As System.Reflection.PropertyInfo = dgvType.GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
        pi.SetValue(dgv, setting, Nothing)
    End Sub

End Module
