' Stand-in for Microsoft.Practices.ObjectBuilder (no registry serves it): the CreateNew attribute that the
' work item's builder (CompositeUI.vb) reads.
Namespace Microsoft.Practices.ObjectBuilder

    ''' <summary>
    ''' Marks a property that the builder sets to a newly built object of the property's type.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property, Inherited:=True)> _
    Public NotInheritable Class CreateNewAttribute
        Inherits Attribute
    End Class

End Namespace
