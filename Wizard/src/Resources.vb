' Stands in for the wizard's missing Resources.resx: blank placeholder images, sized as the
' designer shows them, under the names the code uses (CC_New_536х293 has a Cyrillic letter).
Namespace My.Resources
    Friend Module Resources
        Friend ReadOnly Property AlreVan_Logo As Bitmap = New Bitmap(197, 95)
        Friend ReadOnly Property ZWCAD_Logo As Bitmap = New Bitmap(197, 95)
        Friend ReadOnly Property Zenlevia_Design_Logo As Bitmap = New Bitmap(190, 55)
        Friend ReadOnly Property CC_New_536х293 As Bitmap = New Bitmap(536, 293)
    End Module
End Namespace
