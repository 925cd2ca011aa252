Namespace My.Resources

    '''<summary>
    '''  Capitoli della Bibbia da _0279 a _0562 (letti da Bibbia.Libri.vb), parte del modulo fortemente tipizzato delle risorse.
    '''</summary>
    Partial Friend Module Resources

        Friend ReadOnly Property _0279() As String
            Get
                Return ResourceManager.GetString("_0279", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0280() As String
            Get
                Return ResourceManager.GetString("_0280", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0281() As String
            Get
                Return ResourceManager.GetString("_0281", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0282() As String
            Get
                Return ResourceManager.GetString("_0282", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0283() As String
            Get
                Return ResourceManager.GetString("_0283", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0284() As String
            Get
                Return ResourceManager.GetString("_0284", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0285() As String
            Get
                Return ResourceManager.GetString("_0285", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0286() As String
            Get
                Return ResourceManager.GetString("_0286", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0287() As String
            Get
                Return ResourceManager.GetString("_0287", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0288() As String
            Get
                Return ResourceManager.GetString("_0288", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0289() As String
            Get
                Return ResourceManager.GetString("_0289", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0290() As String
            Get
                Return ResourceManager.GetString("_0290", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0291() As String
            Get
                Return ResourceManager.GetString("_0291", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0292() As String
            Get
                Return ResourceManager.GetString("_0292", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0293() As String
            Get
                Return ResourceManager.GetString("_0293", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0294() As String
            Get
                Return ResourceManager.GetString("_0294", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0295() As String
            Get
                Return ResourceManager.GetString("_0295", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0296() As String
            Get
                Return ResourceManager.GetString("_0296", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0297() As String
            Get
                Return ResourceManager.GetString("_0297", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0298() As String
            Get
                Return ResourceManager.GetString("_0298", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0299() As String
            Get
                Return ResourceManager.GetString("_0299", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0300() As String
            Get
                Return ResourceManager.GetString("_0300", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0301() As String
            Get
                Return ResourceManager.GetString("_0301", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0302() As String
            Get
                Return ResourceManager.GetString("_0302", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0303() As String
            Get
                Return ResourceManager.GetString("_0303", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0304() As String
            Get
                Return ResourceManager.GetString("_0304", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0305() As String
            Get
                Return ResourceManager.GetString("_0305", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0306() As String
            Get
                Return ResourceManager.GetString("_0306", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0307() As String
            Get
                Return ResourceManager.GetString("_0307", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0308() As String
            Get
                Return ResourceManager.GetString("_0308", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0309() As String
            Get
                Return ResourceManager.GetString("_0309", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0310() As String
            Get
                Return ResourceManager.GetString("_0310", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0311() As String
            Get
                Return ResourceManager.GetString("_0311", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0312() As String
            Get
                Return ResourceManager.GetString("_0312", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0313() As String
            Get
                Return ResourceManager.GetString("_0313", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0314() As String
            Get
                Return ResourceManager.GetString("_0314", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0315() As String
            Get
                Return ResourceManager.GetString("_0315", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0316() As String
            Get
                Return ResourceManager.GetString("_0316", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0317() As String
            Get
                Return ResourceManager.GetString("_0317", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0318() As String
            Get
                Return ResourceManager.GetString("_0318", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0319() As String
            Get
                Return ResourceManager.GetString("_0319", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0320() As String
            Get
                Return ResourceManager.GetString("_0320", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0321() As String
            Get
                Return ResourceManager.GetString("_0321", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0322() As String
            Get
                Return ResourceManager.GetString("_0322", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0323() As String
            Get
                Return ResourceManager.GetString("_0323", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0324() As String
            Get
                Return ResourceManager.GetString("_0324", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0325() As String
            Get
                Return ResourceManager.GetString("_0325", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0326() As String
            Get
                Return ResourceManager.GetString("_0326", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0327() As String
            Get
                Return ResourceManager.GetString("_0327", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0328() As String
            Get
                Return ResourceManager.GetString("_0328", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0329() As String
            Get
                Return ResourceManager.GetString("_0329", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0330() As String
            Get
                Return ResourceManager.GetString("_0330", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0331() As String
            Get
                Return ResourceManager.GetString("_0331", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0332() As String
            Get
                Return ResourceManager.GetString("_0332", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0333() As String
            Get
                Return ResourceManager.GetString("_0333", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0334() As String
            Get
                Return ResourceManager.GetString("_0334", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0335() As String
            Get
                Return ResourceManager.GetString("_0335", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0336() As String
            Get
                Return ResourceManager.GetString("_0336", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0337() As String
            Get
                Return ResourceManager.GetString("_0337", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0338() As String
            Get
                Return ResourceManager.GetString("_0338", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0339() As String
            Get
                Return ResourceManager.GetString("_0339", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0340() As String
            Get
                Return ResourceManager.GetString("_0340", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0341() As String
            Get
                Return ResourceManager.GetString("_0341", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0342() As String
            Get
                Return ResourceManager.GetString("_0342", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0343() As String
            Get
                Return ResourceManager.GetString("_0343", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0344() As String
            Get
                Return ResourceManager.GetString("_0344", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0345() As String
            Get
                Return ResourceManager.GetString("_0345", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0346() As String
            Get
                Return ResourceManager.GetString("_0346", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0347() As String
            Get
                Return ResourceManager.GetString("_0347", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0348() As String
            Get
                Return ResourceManager.GetString("_0348", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0349() As String
            Get
                Return ResourceManager.GetString("_0349", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0350() As String
            Get
                Return ResourceManager.GetString("_0350", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0351() As String
            Get
                Return ResourceManager.GetString("_0351", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0352() As String
            Get
                Return ResourceManager.GetString("_0352", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0353() As String
            Get
                Return ResourceManager.GetString("_0353", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0354() As String
            Get
                Return ResourceManager.GetString("_0354", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0355() As String
            Get
                Return ResourceManager.GetString("_0355", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0356() As String
            Get
                Return ResourceManager.GetString("_0356", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0357() As String
            Get
                Return ResourceManager.GetString("_0357", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0358() As String
            Get
                Return ResourceManager.GetString("_0358", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0359() As String
            Get
                Return ResourceManager.GetString("_0359", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0360() As String
            Get
                Return ResourceManager.GetString("_0360", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0361() As String
            Get
                Return ResourceManager.GetString("_0361", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0362() As String
            Get
                Return ResourceManager.GetString("_0362", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0363() As String
            Get
                Return ResourceManager.GetString("_0363", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0364() As String
            Get
                Return ResourceManager.GetString("_0364", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0365() As String
            Get
                Return ResourceManager.GetString("_0365", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0366() As String
            Get
                Return ResourceManager.GetString("_0366", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0367() As String
            Get
                Return ResourceManager.GetString("_0367", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0368() As String
            Get
                Return ResourceManager.GetString("_0368", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0369() As String
            Get
                Return ResourceManager.GetString("_0369", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0370() As String
            Get
                Return ResourceManager.GetString("_0370", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0371() As String
            Get
                Return ResourceManager.GetString("_0371", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0372() As String
            Get
                Return ResourceManager.GetString("_0372", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0373() As String
            Get
                Return ResourceManager.GetString("_0373", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0374() As String
            Get
                Return ResourceManager.GetString("_0374", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0375() As String
            Get
                Return ResourceManager.GetString("_0375", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0376() As String
            Get
                Return ResourceManager.GetString("_0376", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0377() As String
            Get
                Return ResourceManager.GetString("_0377", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0378() As String
            Get
                Return ResourceManager.GetString("_0378", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0379() As String
            Get
                Return ResourceManager.GetString("_0379", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0380() As String
            Get
                Return ResourceManager.GetString("_0380", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0381() As String
            Get
                Return ResourceManager.GetString("_0381", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0382() As String
            Get
                Return ResourceManager.GetString("_0382", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0383() As String
            Get
                Return ResourceManager.GetString("_0383", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0384() As String
            Get
                Return ResourceManager.GetString("_0384", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0385() As String
            Get
                Return ResourceManager.GetString("_0385", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0386() As String
            Get
                Return ResourceManager.GetString("_0386", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0387() As String
            Get
                Return ResourceManager.GetString("_0387", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0388() As String
            Get
                Return ResourceManager.GetString("_0388", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0389() As String
            Get
                Return ResourceManager.GetString("_0389", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0390() As String
            Get
                Return ResourceManager.GetString("_0390", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0391() As String
            Get
                Return ResourceManager.GetString("_0391", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0392() As String
            Get
                Return ResourceManager.GetString("_0392", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0393() As String
            Get
                Return ResourceManager.GetString("_0393", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0394() As String
            Get
                Return ResourceManager.GetString("_0394", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0395() As String
            Get
                Return ResourceManager.GetString("_0395", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0396() As String
            Get
                Return ResourceManager.GetString("_0396", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0397() As String
            Get
                Return ResourceManager.GetString("_0397", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0398() As String
            Get
                Return ResourceManager.GetString("_0398", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0399() As String
            Get
                Return ResourceManager.GetString("_0399", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0400() As String
            Get
                Return ResourceManager.GetString("_0400", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0401() As String
            Get
                Return ResourceManager.GetString("_0401", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0402() As String
            Get
                Return ResourceManager.GetString("_0402", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0403() As String
            Get
                Return ResourceManager.GetString("_0403", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0404() As String
            Get
                Return ResourceManager.GetString("_0404", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0405() As String
            Get
                Return ResourceManager.GetString("_0405", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0406() As String
            Get
                Return ResourceManager.GetString("_0406", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0407() As String
            Get
                Return ResourceManager.GetString("_0407", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0408() As String
            Get
                Return ResourceManager.GetString("_0408", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0409() As String
            Get
                Return ResourceManager.GetString("_0409", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0410() As String
            Get
                Return ResourceManager.GetString("_0410", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0411() As String
            Get
                Return ResourceManager.GetString("_0411", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0412() As String
            Get
                Return ResourceManager.GetString("_0412", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0413() As String
            Get
                Return ResourceManager.GetString("_0413", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0414() As String
            Get
                Return ResourceManager.GetString("_0414", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0415() As String
            Get
                Return ResourceManager.GetString("_0415", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0416() As String
            Get
                Return ResourceManager.GetString("_0416", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0417() As String
            Get
                Return ResourceManager.GetString("_0417", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0418() As String
            Get
                Return ResourceManager.GetString("_0418", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0419() As String
            Get
                Return ResourceManager.GetString("_0419", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0420() As String
            Get
                Return ResourceManager.GetString("_0420", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0421() As String
            Get
                Return ResourceManager.GetString("_0421", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0422() As String
            Get
                Return ResourceManager.GetString("_0422", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0423() As String
            Get
                Return ResourceManager.GetString("_0423", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0424() As String
            Get
                Return ResourceManager.GetString("_0424", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0425() As String
            Get
                Return ResourceManager.GetString("_0425", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0426() As String
            Get
                Return ResourceManager.GetString("_0426", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0427() As String
            Get
                Return ResourceManager.GetString("_0427", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0428() As String
            Get
                Return ResourceManager.GetString("_0428", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0429() As String
            Get
                Return ResourceManager.GetString("_0429", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0430() As String
            Get
                Return ResourceManager.GetString("_0430", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0431() As String
            Get
                Return ResourceManager.GetString("_0431", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0432() As String
            Get
                Return ResourceManager.GetString("_0432", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0433() As String
            Get
                Return ResourceManager.GetString("_0433", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0434() As String
            Get
                Return ResourceManager.GetString("_0434", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0435() As String
            Get
                Return ResourceManager.GetString("_0435", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0436() As String
            Get
                Return ResourceManager.GetString("_0436", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0437() As String
            Get
                Return ResourceManager.GetString("_0437", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0438() As String
            Get
                Return ResourceManager.GetString("_0438", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0439() As String
            Get
                Return ResourceManager.GetString("_0439", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0440() As String
            Get
                Return ResourceManager.GetString("_0440", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0441() As String
            Get
                Return ResourceManager.GetString("_0441", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0442() As String
            Get
                Return ResourceManager.GetString("_0442", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0443() As String
            Get
                Return ResourceManager.GetString("_0443", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0444() As String
            Get
                Return ResourceManager.GetString("_0444", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0445() As String
            Get
                Return ResourceManager.GetString("_0445", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0446() As String
            Get
                Return ResourceManager.GetString("_0446", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0447() As String
            Get
                Return ResourceManager.GetString("_0447", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0448() As String
            Get
                Return ResourceManager.GetString("_0448", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0449() As String
            Get
                Return ResourceManager.GetString("_0449", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0450() As String
            Get
                Return ResourceManager.GetString("_0450", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0451() As String
            Get
                Return ResourceManager.GetString("_0451", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0452() As String
            Get
                Return ResourceManager.GetString("_0452", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0453() As String
            Get
                Return ResourceManager.GetString("_0453", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0454() As String
            Get
                Return ResourceManager.GetString("_0454", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0455() As String
            Get
                Return ResourceManager.GetString("_0455", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0456() As String
            Get
                Return ResourceManager.GetString("_0456", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0457() As String
            Get
                Return ResourceManager.GetString("_0457", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0458() As String
            Get
                Return ResourceManager.GetString("_0458", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0459() As String
            Get
                Return ResourceManager.GetString("_0459", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0460() As String
            Get
                Return ResourceManager.GetString("_0460", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0461() As String
            Get
                Return ResourceManager.GetString("_0461", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0462() As String
            Get
                Return ResourceManager.GetString("_0462", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0463() As String
            Get
                Return ResourceManager.GetString("_0463", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0464() As String
            Get
                Return ResourceManager.GetString("_0464", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0465() As String
            Get
                Return ResourceManager.GetString("_0465", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0466() As String
            Get
                Return ResourceManager.GetString("_0466", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0467() As String
            Get
                Return ResourceManager.GetString("_0467", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0468() As String
            Get
                Return ResourceManager.GetString("_0468", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0469() As String
            Get
                Return ResourceManager.GetString("_0469", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0470() As String
            Get
                Return ResourceManager.GetString("_0470", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0471() As String
            Get
                Return ResourceManager.GetString("_0471", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0472() As String
            Get
                Return ResourceManager.GetString("_0472", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0473() As String
            Get
                Return ResourceManager.GetString("_0473", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0474() As String
            Get
                Return ResourceManager.GetString("_0474", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0475() As String
            Get
                Return ResourceManager.GetString("_0475", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0476() As String
            Get
                Return ResourceManager.GetString("_0476", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0477() As String
            Get
                Return ResourceManager.GetString("_0477", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0478() As String
            Get
                Return ResourceManager.GetString("_0478", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0479() As String
            Get
                Return ResourceManager.GetString("_0479", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0480() As String
            Get
                Return ResourceManager.GetString("_0480", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0481() As String
            Get
                Return ResourceManager.GetString("_0481", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0482() As String
            Get
                Return ResourceManager.GetString("_0482", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0483() As String
            Get
                Return ResourceManager.GetString("_0483", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0484() As String
            Get
                Return ResourceManager.GetString("_0484", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0485() As String
            Get
                Return ResourceManager.GetString("_0485", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0486() As String
            Get
                Return ResourceManager.GetString("_0486", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0487() As String
            Get
                Return ResourceManager.GetString("_0487", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0488() As String
            Get
                Return ResourceManager.GetString("_0488", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0489() As String
            Get
                Return ResourceManager.GetString("_0489", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0490() As String
            Get
                Return ResourceManager.GetString("_0490", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0491() As String
            Get
                Return ResourceManager.GetString("_0491", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0492() As String
            Get
                Return ResourceManager.GetString("_0492", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0493() As String
            Get
                Return ResourceManager.GetString("_0493", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0494() As String
            Get
                Return ResourceManager.GetString("_0494", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0495() As String
            Get
                Return ResourceManager.GetString("_0495", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0496() As String
            Get
                Return ResourceManager.GetString("_0496", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0497() As String
            Get
                Return ResourceManager.GetString("_0497", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0498() As String
            Get
                Return ResourceManager.GetString("_0498", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0499() As String
            Get
                Return ResourceManager.GetString("_0499", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0500() As String
            Get
                Return ResourceManager.GetString("_0500", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0501() As String
            Get
                Return ResourceManager.GetString("_0501", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0502() As String
            Get
                Return ResourceManager.GetString("_0502", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0503() As String
            Get
                Return ResourceManager.GetString("_0503", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0504() As String
            Get
                Return ResourceManager.GetString("_0504", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0505() As String
            Get
                Return ResourceManager.GetString("_0505", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0506() As String
            Get
                Return ResourceManager.GetString("_0506", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0507() As String
            Get
                Return ResourceManager.GetString("_0507", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0508() As String
            Get
                Return ResourceManager.GetString("_0508", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0509() As String
            Get
                Return ResourceManager.GetString("_0509", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0510() As String
            Get
                Return ResourceManager.GetString("_0510", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0511() As String
            Get
                Return ResourceManager.GetString("_0511", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0512() As String
            Get
                Return ResourceManager.GetString("_0512", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0513() As String
            Get
                Return ResourceManager.GetString("_0513", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0514() As String
            Get
                Return ResourceManager.GetString("_0514", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0515() As String
            Get
                Return ResourceManager.GetString("_0515", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0516() As String
            Get
                Return ResourceManager.GetString("_0516", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0517() As String
            Get
                Return ResourceManager.GetString("_0517", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0518() As String
            Get
                Return ResourceManager.GetString("_0518", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0519() As String
            Get
                Return ResourceManager.GetString("_0519", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0520() As String
            Get
                Return ResourceManager.GetString("_0520", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0521() As String
            Get
                Return ResourceManager.GetString("_0521", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0522() As String
            Get
                Return ResourceManager.GetString("_0522", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0523() As String
            Get
                Return ResourceManager.GetString("_0523", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0524() As String
            Get
                Return ResourceManager.GetString("_0524", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0525() As String
            Get
                Return ResourceManager.GetString("_0525", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0526() As String
            Get
                Return ResourceManager.GetString("_0526", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0527() As String
            Get
                Return ResourceManager.GetString("_0527", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0528() As String
            Get
                Return ResourceManager.GetString("_0528", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0529() As String
            Get
                Return ResourceManager.GetString("_0529", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0530() As String
            Get
                Return ResourceManager.GetString("_0530", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0531() As String
            Get
                Return ResourceManager.GetString("_0531", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0532() As String
            Get
                Return ResourceManager.GetString("_0532", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0533() As String
            Get
                Return ResourceManager.GetString("_0533", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0534() As String
            Get
                Return ResourceManager.GetString("_0534", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0535() As String
            Get
                Return ResourceManager.GetString("_0535", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0536() As String
            Get
                Return ResourceManager.GetString("_0536", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0537() As String
            Get
                Return ResourceManager.GetString("_0537", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0538() As String
            Get
                Return ResourceManager.GetString("_0538", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0539() As String
            Get
                Return ResourceManager.GetString("_0539", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0540() As String
            Get
                Return ResourceManager.GetString("_0540", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0541() As String
            Get
                Return ResourceManager.GetString("_0541", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0542() As String
            Get
                Return ResourceManager.GetString("_0542", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0543() As String
            Get
                Return ResourceManager.GetString("_0543", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0544() As String
            Get
                Return ResourceManager.GetString("_0544", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0545() As String
            Get
                Return ResourceManager.GetString("_0545", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0546() As String
            Get
                Return ResourceManager.GetString("_0546", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0547() As String
            Get
                Return ResourceManager.GetString("_0547", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0548() As String
            Get
                Return ResourceManager.GetString("_0548", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0549() As String
            Get
                Return ResourceManager.GetString("_0549", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0550() As String
            Get
                Return ResourceManager.GetString("_0550", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0551() As String
            Get
                Return ResourceManager.GetString("_0551", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0552() As String
            Get
                Return ResourceManager.GetString("_0552", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0553() As String
            Get
                Return ResourceManager.GetString("_0553", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0554() As String
            Get
                Return ResourceManager.GetString("_0554", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0555() As String
            Get
                Return ResourceManager.GetString("_0555", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0556() As String
            Get
                Return ResourceManager.GetString("_0556", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0557() As String
            Get
                Return ResourceManager.GetString("_0557", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0558() As String
            Get
                Return ResourceManager.GetString("_0558", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0559() As String
            Get
                Return ResourceManager.GetString("_0559", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0560() As String
            Get
                Return ResourceManager.GetString("_0560", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0561() As String
            Get
                Return ResourceManager.GetString("_0561", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0562() As String
            Get
                Return ResourceManager.GetString("_0562", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
