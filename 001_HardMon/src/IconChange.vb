''' <summary>
''' The icons of the sensor tree: hardware icons, category icons and sensor icons, read by Form1.
''' defaulticonset fills them with the program's own images.
''' </summary>
Module IconChange

    ''' <summary>
    ''' These fields are shared program-wide and stay Nothing until defaulticonset runs. The tests
    ''' compare tree icons to them with Is, so the tree must hold these same objects.
    ''' </summary>
    Public icomputer As Image
    Public MotherboardIcon As Image
    Public CpuIcon As Image
    Public GpuIcon As Image
    Public iram As Image
    Public HddIcon As Image
    Public ibattery As Image
    Public inetwork As Image
    Public sclock As Image
    Public sload As Image
    Public stemp As Image
    Public spower As Image
    Public sfan As Image
    Public svoltage As Image
    Public susage As Image
    Public iother As Image
    Public spercent As Image
    Public sdischargerate As Image
    Public schargerate As Image
    Public schemistry As Image
    Public smanufacturer As Image
    Public sdesigncapacity As Image
    Public shealth As Image
    Public sdownload As Image
    Public supload As Image

    ''' <summary>
    ''' Each field gets the resource of the same name. My.Resources returns a new Image on each
    ''' access, so calling this again replaces every object, and icons already in the tree stop
    ''' being Is-equal to the fields.
    ''' </summary>
    Public Sub defaulticonset()
        icomputer = My.Resources.icomputer
        MotherboardIcon = My.Resources.MotherboardIcon
        CpuIcon = My.Resources.CpuIcon
        GpuIcon = My.Resources.GpuIcon
        iram = My.Resources.iram
        HddIcon = My.Resources.HddIcon
        ibattery = My.Resources.ibattery
        inetwork = My.Resources.inetwork
        sclock = My.Resources.sclock
        sload = My.Resources.sload
        stemp = My.Resources.stemp
        spower = My.Resources.spower
        sfan = My.Resources.sfan
        svoltage = My.Resources.svoltage
        susage = My.Resources.susage
        iother = My.Resources.iother
        spercent = My.Resources.spercent
        sdischargerate = My.Resources.sdischargerate
        schargerate = My.Resources.schargerate
        schemistry = My.Resources.schemistry
        smanufacturer = My.Resources.smanufacturer
        sdesigncapacity = My.Resources.sdesigncapacity
        shealth = My.Resources.shealth
        sdownload = My.Resources.sdownload
        supload = My.Resources.supload
    End Sub
End Module
