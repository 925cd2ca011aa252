Namespace My.Resources

    '''<summary>
    '''  用於查詢當地語系化字串等資源的強型別資源類別，等等。
    '''</summary>
    Partial Friend Module Resources

        Friend ReadOnly Property _0563() As String
            Get
                Return ResourceManager.GetString("_0563", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0564() As String
            Get
                Return ResourceManager.GetString("_0564", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0565() As String
            Get
                Return ResourceManager.GetString("_0565", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0566() As String
            Get
                Return ResourceManager.GetString("_0566", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0567() As String
            Get
                Return ResourceManager.GetString("_0567", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0568() As String
            Get
                Return ResourceManager.GetString("_0568", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0569() As String
            Get
                Return ResourceManager.GetString("_0569", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0570() As String
            Get
                Return ResourceManager.GetString("_0570", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0571() As String
            Get
                Return ResourceManager.GetString("_0571", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0572() As String
            Get
                Return ResourceManager.GetString("_0572", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0573() As String
            Get
                Return ResourceManager.GetString("_0573", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0574() As String
            Get
                Return ResourceManager.GetString("_0574", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0575() As String
            Get
                Return ResourceManager.GetString("_0575", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0576() As String
            Get
                Return ResourceManager.GetString("_0576", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0577() As String
            Get
                Return ResourceManager.GetString("_0577", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0578() As String
            Get
                Return ResourceManager.GetString("_0578", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0579() As String
            Get
                Return ResourceManager.GetString("_0579", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0580() As String
            Get
                Return ResourceManager.GetString("_0580", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0581() As String
            Get
                Return ResourceManager.GetString("_0581", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0582() As String
            Get
                Return ResourceManager.GetString("_0582", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0583() As String
            Get
                Return ResourceManager.GetString("_0583", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0584() As String
            Get
                Return ResourceManager.GetString("_0584", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0585() As String
            Get
                Return ResourceManager.GetString("_0585", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0586() As String
            Get
                Return ResourceManager.GetString("_0586", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0587() As String
            Get
                Return ResourceManager.GetString("_0587", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0588() As String
            Get
                Return ResourceManager.GetString("_0588", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0589() As String
            Get
                Return ResourceManager.GetString("_0589", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0590() As String
            Get
                Return ResourceManager.GetString("_0590", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0591() As String
            Get
                Return ResourceManager.GetString("_0591", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0592() As String
            Get
                Return ResourceManager.GetString("_0592", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0593() As String
            Get
                Return ResourceManager.GetString("_0593", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0594() As String
            Get
                Return ResourceManager.GetString("_0594", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0595() As String
            Get
                Return ResourceManager.GetString("_0595", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0596() As String
            Get
                Return ResourceManager.GetString("_0596", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0597() As String
            Get
                Return ResourceManager.GetString("_0597", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0598() As String
            Get
                Return ResourceManager.GetString("_0598", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0599() As String
            Get
                Return ResourceManager.GetString("_0599", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0600() As String
            Get
                Return ResourceManager.GetString("_0600", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0601() As String
            Get
                Return ResourceManager.GetString("_0601", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0602() As String
            Get
                Return ResourceManager.GetString("_0602", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0603() As String
            Get
                Return ResourceManager.GetString("_0603", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0604() As String
            Get
                Return ResourceManager.GetString("_0604", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0605() As String
            Get
                Return ResourceManager.GetString("_0605", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0606() As String
            Get
                Return ResourceManager.GetString("_0606", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0607() As String
            Get
                Return ResourceManager.GetString("_0607", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0608() As String
            Get
                Return ResourceManager.GetString("_0608", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0609() As String
            Get
                Return ResourceManager.GetString("_0609", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0610() As String
            Get
                Return ResourceManager.GetString("_0610", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0611() As String
            Get
                Return ResourceManager.GetString("_0611", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0612() As String
            Get
                Return ResourceManager.GetString("_0612", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0613() As String
            Get
                Return ResourceManager.GetString("_0613", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0614() As String
            Get
                Return ResourceManager.GetString("_0614", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0615() As String
            Get
                Return ResourceManager.GetString("_0615", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0616() As String
            Get
                Return ResourceManager.GetString("_0616", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0617() As String
            Get
                Return ResourceManager.GetString("_0617", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0618() As String
            Get
                Return ResourceManager.GetString("_0618", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0619() As String
            Get
                Return ResourceManager.GetString("_0619", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0620() As String
            Get
                Return ResourceManager.GetString("_0620", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0621() As String
            Get
                Return ResourceManager.GetString("_0621", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0622() As String
            Get
                Return ResourceManager.GetString("_0622", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0623() As String
            Get
                Return ResourceManager.GetString("_0623", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0624() As String
            Get
                Return ResourceManager.GetString("_0624", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0625() As String
            Get
                Return ResourceManager.GetString("_0625", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0626() As String
            Get
                Return ResourceManager.GetString("_0626", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0627() As String
            Get
                Return ResourceManager.GetString("_0627", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0628() As String
            Get
                Return ResourceManager.GetString("_0628", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0629() As String
            Get
                Return ResourceManager.GetString("_0629", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0630() As String
            Get
                Return ResourceManager.GetString("_0630", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0631() As String
            Get
                Return ResourceManager.GetString("_0631", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0632() As String
            Get
                Return ResourceManager.GetString("_0632", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0633() As String
            Get
                Return ResourceManager.GetString("_0633", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0634() As String
            Get
                Return ResourceManager.GetString("_0634", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0635() As String
            Get
                Return ResourceManager.GetString("_0635", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0636() As String
            Get
                Return ResourceManager.GetString("_0636", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0637() As String
            Get
                Return ResourceManager.GetString("_0637", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0638() As String
            Get
                Return ResourceManager.GetString("_0638", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0639() As String
            Get
                Return ResourceManager.GetString("_0639", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0640() As String
            Get
                Return ResourceManager.GetString("_0640", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0641() As String
            Get
                Return ResourceManager.GetString("_0641", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0642() As String
            Get
                Return ResourceManager.GetString("_0642", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0643() As String
            Get
                Return ResourceManager.GetString("_0643", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0644() As String
            Get
                Return ResourceManager.GetString("_0644", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0645() As String
            Get
                Return ResourceManager.GetString("_0645", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0646() As String
            Get
                Return ResourceManager.GetString("_0646", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0647() As String
            Get
                Return ResourceManager.GetString("_0647", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0648() As String
            Get
                Return ResourceManager.GetString("_0648", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0649() As String
            Get
                Return ResourceManager.GetString("_0649", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0650() As String
            Get
                Return ResourceManager.GetString("_0650", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0651() As String
            Get
                Return ResourceManager.GetString("_0651", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0652() As String
            Get
                Return ResourceManager.GetString("_0652", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0653() As String
            Get
                Return ResourceManager.GetString("_0653", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0654() As String
            Get
                Return ResourceManager.GetString("_0654", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0655() As String
            Get
                Return ResourceManager.GetString("_0655", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0656() As String
            Get
                Return ResourceManager.GetString("_0656", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0657() As String
            Get
                Return ResourceManager.GetString("_0657", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0658() As String
            Get
                Return ResourceManager.GetString("_0658", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0659() As String
            Get
                Return ResourceManager.GetString("_0659", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0660() As String
            Get
                Return ResourceManager.GetString("_0660", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0661() As String
            Get
                Return ResourceManager.GetString("_0661", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0662() As String
            Get
                Return ResourceManager.GetString("_0662", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0663() As String
            Get
                Return ResourceManager.GetString("_0663", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0664() As String
            Get
                Return ResourceManager.GetString("_0664", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0665() As String
            Get
                Return ResourceManager.GetString("_0665", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0666() As String
            Get
                Return ResourceManager.GetString("_0666", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0667() As String
            Get
                Return ResourceManager.GetString("_0667", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0668() As String
            Get
                Return ResourceManager.GetString("_0668", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0669() As String
            Get
                Return ResourceManager.GetString("_0669", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0670() As String
            Get
                Return ResourceManager.GetString("_0670", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0671() As String
            Get
                Return ResourceManager.GetString("_0671", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0672() As String
            Get
                Return ResourceManager.GetString("_0672", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0673() As String
            Get
                Return ResourceManager.GetString("_0673", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0674() As String
            Get
                Return ResourceManager.GetString("_0674", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0675() As String
            Get
                Return ResourceManager.GetString("_0675", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0676() As String
            Get
                Return ResourceManager.GetString("_0676", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0677() As String
            Get
                Return ResourceManager.GetString("_0677", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0678() As String
            Get
                Return ResourceManager.GetString("_0678", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0679() As String
            Get
                Return ResourceManager.GetString("_0679", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0680() As String
            Get
                Return ResourceManager.GetString("_0680", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0681() As String
            Get
                Return ResourceManager.GetString("_0681", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0682() As String
            Get
                Return ResourceManager.GetString("_0682", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0683() As String
            Get
                Return ResourceManager.GetString("_0683", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0684() As String
            Get
                Return ResourceManager.GetString("_0684", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0685() As String
            Get
                Return ResourceManager.GetString("_0685", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0686() As String
            Get
                Return ResourceManager.GetString("_0686", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0687() As String
            Get
                Return ResourceManager.GetString("_0687", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0688() As String
            Get
                Return ResourceManager.GetString("_0688", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0689() As String
            Get
                Return ResourceManager.GetString("_0689", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0690() As String
            Get
                Return ResourceManager.GetString("_0690", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0691() As String
            Get
                Return ResourceManager.GetString("_0691", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0692() As String
            Get
                Return ResourceManager.GetString("_0692", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0693() As String
            Get
                Return ResourceManager.GetString("_0693", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0694() As String
            Get
                Return ResourceManager.GetString("_0694", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0695() As String
            Get
                Return ResourceManager.GetString("_0695", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0696() As String
            Get
                Return ResourceManager.GetString("_0696", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0697() As String
            Get
                Return ResourceManager.GetString("_0697", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0698() As String
            Get
                Return ResourceManager.GetString("_0698", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0699() As String
            Get
                Return ResourceManager.GetString("_0699", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0700() As String
            Get
                Return ResourceManager.GetString("_0700", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0701() As String
            Get
                Return ResourceManager.GetString("_0701", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0702() As String
            Get
                Return ResourceManager.GetString("_0702", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0703() As String
            Get
                Return ResourceManager.GetString("_0703", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0704() As String
            Get
                Return ResourceManager.GetString("_0704", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0705() As String
            Get
                Return ResourceManager.GetString("_0705", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0706() As String
            Get
                Return ResourceManager.GetString("_0706", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0707() As String
            Get
                Return ResourceManager.GetString("_0707", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0708() As String
            Get
                Return ResourceManager.GetString("_0708", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0709() As String
            Get
                Return ResourceManager.GetString("_0709", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0710() As String
            Get
                Return ResourceManager.GetString("_0710", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0711() As String
            Get
                Return ResourceManager.GetString("_0711", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0712() As String
            Get
                Return ResourceManager.GetString("_0712", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0713() As String
            Get
                Return ResourceManager.GetString("_0713", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0714() As String
            Get
                Return ResourceManager.GetString("_0714", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0715() As String
            Get
                Return ResourceManager.GetString("_0715", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0716() As String
            Get
                Return ResourceManager.GetString("_0716", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0717() As String
            Get
                Return ResourceManager.GetString("_0717", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0718() As String
            Get
                Return ResourceManager.GetString("_0718", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0719() As String
            Get
                Return ResourceManager.GetString("_0719", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0720() As String
            Get
                Return ResourceManager.GetString("_0720", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0721() As String
            Get
                Return ResourceManager.GetString("_0721", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0722() As String
            Get
                Return ResourceManager.GetString("_0722", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0723() As String
            Get
                Return ResourceManager.GetString("_0723", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0724() As String
            Get
                Return ResourceManager.GetString("_0724", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0725() As String
            Get
                Return ResourceManager.GetString("_0725", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0726() As String
            Get
                Return ResourceManager.GetString("_0726", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0727() As String
            Get
                Return ResourceManager.GetString("_0727", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0728() As String
            Get
                Return ResourceManager.GetString("_0728", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0729() As String
            Get
                Return ResourceManager.GetString("_0729", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0730() As String
            Get
                Return ResourceManager.GetString("_0730", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0731() As String
            Get
                Return ResourceManager.GetString("_0731", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0732() As String
            Get
                Return ResourceManager.GetString("_0732", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0733() As String
            Get
                Return ResourceManager.GetString("_0733", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0734() As String
            Get
                Return ResourceManager.GetString("_0734", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0735() As String
            Get
                Return ResourceManager.GetString("_0735", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0736() As String
            Get
                Return ResourceManager.GetString("_0736", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0737() As String
            Get
                Return ResourceManager.GetString("_0737", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0738() As String
            Get
                Return ResourceManager.GetString("_0738", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0739() As String
            Get
                Return ResourceManager.GetString("_0739", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0740() As String
            Get
                Return ResourceManager.GetString("_0740", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0741() As String
            Get
                Return ResourceManager.GetString("_0741", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0742() As String
            Get
                Return ResourceManager.GetString("_0742", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0743() As String
            Get
                Return ResourceManager.GetString("_0743", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0744() As String
            Get
                Return ResourceManager.GetString("_0744", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0745() As String
            Get
                Return ResourceManager.GetString("_0745", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0746() As String
            Get
                Return ResourceManager.GetString("_0746", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0747() As String
            Get
                Return ResourceManager.GetString("_0747", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0748() As String
            Get
                Return ResourceManager.GetString("_0748", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0749() As String
            Get
                Return ResourceManager.GetString("_0749", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0750() As String
            Get
                Return ResourceManager.GetString("_0750", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0751() As String
            Get
                Return ResourceManager.GetString("_0751", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0752() As String
            Get
                Return ResourceManager.GetString("_0752", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0753() As String
            Get
                Return ResourceManager.GetString("_0753", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0754() As String
            Get
                Return ResourceManager.GetString("_0754", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0755() As String
            Get
                Return ResourceManager.GetString("_0755", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0756() As String
            Get
                Return ResourceManager.GetString("_0756", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0757() As String
            Get
                Return ResourceManager.GetString("_0757", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0758() As String
            Get
                Return ResourceManager.GetString("_0758", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0759() As String
            Get
                Return ResourceManager.GetString("_0759", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0760() As String
            Get
                Return ResourceManager.GetString("_0760", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0761() As String
            Get
                Return ResourceManager.GetString("_0761", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0762() As String
            Get
                Return ResourceManager.GetString("_0762", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0763() As String
            Get
                Return ResourceManager.GetString("_0763", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0764() As String
            Get
                Return ResourceManager.GetString("_0764", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0765() As String
            Get
                Return ResourceManager.GetString("_0765", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0766() As String
            Get
                Return ResourceManager.GetString("_0766", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0767() As String
            Get
                Return ResourceManager.GetString("_0767", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0768() As String
            Get
                Return ResourceManager.GetString("_0768", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0769() As String
            Get
                Return ResourceManager.GetString("_0769", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0770() As String
            Get
                Return ResourceManager.GetString("_0770", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0771() As String
            Get
                Return ResourceManager.GetString("_0771", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0772() As String
            Get
                Return ResourceManager.GetString("_0772", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0773() As String
            Get
                Return ResourceManager.GetString("_0773", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0774() As String
            Get
                Return ResourceManager.GetString("_0774", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0775() As String
            Get
                Return ResourceManager.GetString("_0775", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0776() As String
            Get
                Return ResourceManager.GetString("_0776", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0777() As String
            Get
                Return ResourceManager.GetString("_0777", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0778() As String
            Get
                Return ResourceManager.GetString("_0778", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0779() As String
            Get
                Return ResourceManager.GetString("_0779", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0780() As String
            Get
                Return ResourceManager.GetString("_0780", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0781() As String
            Get
                Return ResourceManager.GetString("_0781", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0782() As String
            Get
                Return ResourceManager.GetString("_0782", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0783() As String
            Get
                Return ResourceManager.GetString("_0783", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0784() As String
            Get
                Return ResourceManager.GetString("_0784", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0785() As String
            Get
                Return ResourceManager.GetString("_0785", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0786() As String
            Get
                Return ResourceManager.GetString("_0786", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0787() As String
            Get
                Return ResourceManager.GetString("_0787", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0788() As String
            Get
                Return ResourceManager.GetString("_0788", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0789() As String
            Get
                Return ResourceManager.GetString("_0789", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0790() As String
            Get
                Return ResourceManager.GetString("_0790", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0791() As String
            Get
                Return ResourceManager.GetString("_0791", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0792() As String
            Get
                Return ResourceManager.GetString("_0792", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0793() As String
            Get
                Return ResourceManager.GetString("_0793", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0794() As String
            Get
                Return ResourceManager.GetString("_0794", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0795() As String
            Get
                Return ResourceManager.GetString("_0795", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0796() As String
            Get
                Return ResourceManager.GetString("_0796", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0797() As String
            Get
                Return ResourceManager.GetString("_0797", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0798() As String
            Get
                Return ResourceManager.GetString("_0798", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0799() As String
            Get
                Return ResourceManager.GetString("_0799", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0800() As String
            Get
                Return ResourceManager.GetString("_0800", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0801() As String
            Get
                Return ResourceManager.GetString("_0801", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0802() As String
            Get
                Return ResourceManager.GetString("_0802", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0803() As String
            Get
                Return ResourceManager.GetString("_0803", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0804() As String
            Get
                Return ResourceManager.GetString("_0804", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0805() As String
            Get
                Return ResourceManager.GetString("_0805", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0806() As String
            Get
                Return ResourceManager.GetString("_0806", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0807() As String
            Get
                Return ResourceManager.GetString("_0807", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0808() As String
            Get
                Return ResourceManager.GetString("_0808", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0809() As String
            Get
                Return ResourceManager.GetString("_0809", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0810() As String
            Get
                Return ResourceManager.GetString("_0810", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0811() As String
            Get
                Return ResourceManager.GetString("_0811", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0812() As String
            Get
                Return ResourceManager.GetString("_0812", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0813() As String
            Get
                Return ResourceManager.GetString("_0813", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0814() As String
            Get
                Return ResourceManager.GetString("_0814", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0815() As String
            Get
                Return ResourceManager.GetString("_0815", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0816() As String
            Get
                Return ResourceManager.GetString("_0816", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0817() As String
            Get
                Return ResourceManager.GetString("_0817", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0818() As String
            Get
                Return ResourceManager.GetString("_0818", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0819() As String
            Get
                Return ResourceManager.GetString("_0819", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0820() As String
            Get
                Return ResourceManager.GetString("_0820", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0821() As String
            Get
                Return ResourceManager.GetString("_0821", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0822() As String
            Get
                Return ResourceManager.GetString("_0822", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0823() As String
            Get
                Return ResourceManager.GetString("_0823", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0824() As String
            Get
                Return ResourceManager.GetString("_0824", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0825() As String
            Get
                Return ResourceManager.GetString("_0825", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0826() As String
            Get
                Return ResourceManager.GetString("_0826", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0827() As String
            Get
                Return ResourceManager.GetString("_0827", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0828() As String
            Get
                Return ResourceManager.GetString("_0828", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0829() As String
            Get
                Return ResourceManager.GetString("_0829", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0830() As String
            Get
                Return ResourceManager.GetString("_0830", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0831() As String
            Get
                Return ResourceManager.GetString("_0831", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0832() As String
            Get
                Return ResourceManager.GetString("_0832", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0833() As String
            Get
                Return ResourceManager.GetString("_0833", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0834() As String
            Get
                Return ResourceManager.GetString("_0834", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0835() As String
            Get
                Return ResourceManager.GetString("_0835", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0836() As String
            Get
                Return ResourceManager.GetString("_0836", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0837() As String
            Get
                Return ResourceManager.GetString("_0837", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0838() As String
            Get
                Return ResourceManager.GetString("_0838", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0839() As String
            Get
                Return ResourceManager.GetString("_0839", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0840() As String
            Get
                Return ResourceManager.GetString("_0840", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0841() As String
            Get
                Return ResourceManager.GetString("_0841", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0842() As String
            Get
                Return ResourceManager.GetString("_0842", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0843() As String
            Get
                Return ResourceManager.GetString("_0843", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0844() As String
            Get
                Return ResourceManager.GetString("_0844", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0845() As String
            Get
                Return ResourceManager.GetString("_0845", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0846() As String
            Get
                Return ResourceManager.GetString("_0846", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
