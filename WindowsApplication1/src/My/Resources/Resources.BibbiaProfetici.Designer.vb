Namespace My.Resources

    Partial Friend Module Resources

        Friend ReadOnly Property _0847() As String
            Get
                Return ResourceManager.GetString("_0847", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0848() As String
            Get
                Return ResourceManager.GetString("_0848", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0849() As String
            Get
                Return ResourceManager.GetString("_0849", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0850() As String
            Get
                Return ResourceManager.GetString("_0850", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0851() As String
            Get
                Return ResourceManager.GetString("_0851", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0852() As String
            Get
                Return ResourceManager.GetString("_0852", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0853() As String
            Get
                Return ResourceManager.GetString("_0853", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0854() As String
            Get
                Return ResourceManager.GetString("_0854", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0855() As String
            Get
                Return ResourceManager.GetString("_0855", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0856() As String
            Get
                Return ResourceManager.GetString("_0856", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0857() As String
            Get
                Return ResourceManager.GetString("_0857", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0858() As String
            Get
                Return ResourceManager.GetString("_0858", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0859() As String
            Get
                Return ResourceManager.GetString("_0859", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0860() As String
            Get
                Return ResourceManager.GetString("_0860", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0861() As String
            Get
                Return ResourceManager.GetString("_0861", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0862() As String
            Get
                Return ResourceManager.GetString("_0862", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0863() As String
            Get
                Return ResourceManager.GetString("_0863", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0864() As String
            Get
                Return ResourceManager.GetString("_0864", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0865() As String
            Get
                Return ResourceManager.GetString("_0865", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0866() As String
            Get
                Return ResourceManager.GetString("_0866", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0867() As String
            Get
                Return ResourceManager.GetString("_0867", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0868() As String
            Get
                Return ResourceManager.GetString("_0868", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0869() As String
            Get
                Return ResourceManager.GetString("_0869", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0870() As String
            Get
                Return ResourceManager.GetString("_0870", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0871() As String
            Get
                Return ResourceManager.GetString("_0871", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0872() As String
            Get
                Return ResourceManager.GetString("_0872", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0873() As String
            Get
                Return ResourceManager.GetString("_0873", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0874() As String
            Get
                Return ResourceManager.GetString("_0874", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0875() As String
            Get
                Return ResourceManager.GetString("_0875", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0876() As String
            Get
                Return ResourceManager.GetString("_0876", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0877() As String
            Get
                Return ResourceManager.GetString("_0877", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0878() As String
            Get
                Return ResourceManager.GetString("_0878", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0879() As String
            Get
                Return ResourceManager.GetString("_0879", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0880() As String
            Get
                Return ResourceManager.GetString("_0880", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0881() As String
            Get
                Return ResourceManager.GetString("_0881", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0882() As String
            Get
                Return ResourceManager.GetString("_0882", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0883() As String
            Get
                Return ResourceManager.GetString("_0883", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0884() As String
            Get
                Return ResourceManager.GetString("_0884", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0885() As String
            Get
                Return ResourceManager.GetString("_0885", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0886() As String
            Get
                Return ResourceManager.GetString("_0886", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0887() As String
            Get
                Return ResourceManager.GetString("_0887", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0888() As String
            Get
                Return ResourceManager.GetString("_0888", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0889() As String
            Get
                Return ResourceManager.GetString("_0889", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0890() As String
            Get
                Return ResourceManager.GetString("_0890", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0891() As String
            Get
                Return ResourceManager.GetString("_0891", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0892() As String
            Get
                Return ResourceManager.GetString("_0892", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0893() As String
            Get
                Return ResourceManager.GetString("_0893", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0894() As String
            Get
                Return ResourceManager.GetString("_0894", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0895() As String
            Get
                Return ResourceManager.GetString("_0895", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0896() As String
            Get
                Return ResourceManager.GetString("_0896", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0897() As String
            Get
                Return ResourceManager.GetString("_0897", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0898() As String
            Get
                Return ResourceManager.GetString("_0898", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0899() As String
            Get
                Return ResourceManager.GetString("_0899", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0900() As String
            Get
                Return ResourceManager.GetString("_0900", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0901() As String
            Get
                Return ResourceManager.GetString("_0901", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0902() As String
            Get
                Return ResourceManager.GetString("_0902", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0903() As String
            Get
                Return ResourceManager.GetString("_0903", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0904() As String
            Get
                Return ResourceManager.GetString("_0904", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0905() As String
            Get
                Return ResourceManager.GetString("_0905", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0906() As String
            Get
                Return ResourceManager.GetString("_0906", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0907() As String
            Get
                Return ResourceManager.GetString("_0907", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0908() As String
            Get
                Return ResourceManager.GetString("_0908", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0909() As String
            Get
                Return ResourceManager.GetString("_0909", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0910() As String
            Get
                Return ResourceManager.GetString("_0910", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0911() As String
            Get
                Return ResourceManager.GetString("_0911", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0912() As String
            Get
                Return ResourceManager.GetString("_0912", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0913() As String
            Get
                Return ResourceManager.GetString("_0913", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0914() As String
            Get
                Return ResourceManager.GetString("_0914", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0915() As String
            Get
                Return ResourceManager.GetString("_0915", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0916() As String
            Get
                Return ResourceManager.GetString("_0916", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0917() As String
            Get
                Return ResourceManager.GetString("_0917", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0918() As String
            Get
                Return ResourceManager.GetString("_0918", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0919() As String
            Get
                Return ResourceManager.GetString("_0919", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0920() As String
            Get
                Return ResourceManager.GetString("_0920", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0921() As String
            Get
                Return ResourceManager.GetString("_0921", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0922() As String
            Get
                Return ResourceManager.GetString("_0922", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0923() As String
            Get
                Return ResourceManager.GetString("_0923", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0924() As String
            Get
                Return ResourceManager.GetString("_0924", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0925() As String
            Get
                Return ResourceManager.GetString("_0925", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0926() As String
            Get
                Return ResourceManager.GetString("_0926", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0927() As String
            Get
                Return ResourceManager.GetString("_0927", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0928() As String
            Get
                Return ResourceManager.GetString("_0928", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0929() As String
            Get
                Return ResourceManager.GetString("_0929", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0930() As String
            Get
                Return ResourceManager.GetString("_0930", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0931() As String
            Get
                Return ResourceManager.GetString("_0931", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0932() As String
            Get
                Return ResourceManager.GetString("_0932", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0933() As String
            Get
                Return ResourceManager.GetString("_0933", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0934() As String
            Get
                Return ResourceManager.GetString("_0934", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0935() As String
            Get
                Return ResourceManager.GetString("_0935", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0936() As String
            Get
                Return ResourceManager.GetString("_0936", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0937() As String
            Get
                Return ResourceManager.GetString("_0937", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0938() As String
            Get
                Return ResourceManager.GetString("_0938", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0939() As String
            Get
                Return ResourceManager.GetString("_0939", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0940() As String
            Get
                Return ResourceManager.GetString("_0940", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0941() As String
            Get
                Return ResourceManager.GetString("_0941", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0942() As String
            Get
                Return ResourceManager.GetString("_0942", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0943() As String
            Get
                Return ResourceManager.GetString("_0943", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0944() As String
            Get
                Return ResourceManager.GetString("_0944", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0945() As String
            Get
                Return ResourceManager.GetString("_0945", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0946() As String
            Get
                Return ResourceManager.GetString("_0946", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0947() As String
            Get
                Return ResourceManager.GetString("_0947", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0948() As String
            Get
                Return ResourceManager.GetString("_0948", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0949() As String
            Get
                Return ResourceManager.GetString("_0949", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0950() As String
            Get
                Return ResourceManager.GetString("_0950", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0951() As String
            Get
                Return ResourceManager.GetString("_0951", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0952() As String
            Get
                Return ResourceManager.GetString("_0952", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0953() As String
            Get
                Return ResourceManager.GetString("_0953", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0954() As String
            Get
                Return ResourceManager.GetString("_0954", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0955() As String
            Get
                Return ResourceManager.GetString("_0955", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0956() As String
            Get
                Return ResourceManager.GetString("_0956", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0957() As String
            Get
                Return ResourceManager.GetString("_0957", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0958() As String
            Get
                Return ResourceManager.GetString("_0958", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0959() As String
            Get
                Return ResourceManager.GetString("_0959", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0960() As String
            Get
                Return ResourceManager.GetString("_0960", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0961() As String
            Get
                Return ResourceManager.GetString("_0961", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0962() As String
            Get
                Return ResourceManager.GetString("_0962", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0963() As String
            Get
                Return ResourceManager.GetString("_0963", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0964() As String
            Get
                Return ResourceManager.GetString("_0964", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0965() As String
            Get
                Return ResourceManager.GetString("_0965", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0966() As String
            Get
                Return ResourceManager.GetString("_0966", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0967() As String
            Get
                Return ResourceManager.GetString("_0967", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0968() As String
            Get
                Return ResourceManager.GetString("_0968", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0969() As String
            Get
                Return ResourceManager.GetString("_0969", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0970() As String
            Get
                Return ResourceManager.GetString("_0970", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0971() As String
            Get
                Return ResourceManager.GetString("_0971", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0972() As String
            Get
                Return ResourceManager.GetString("_0972", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0973() As String
            Get
                Return ResourceManager.GetString("_0973", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0974() As String
            Get
                Return ResourceManager.GetString("_0974", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0975() As String
            Get
                Return ResourceManager.GetString("_0975", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0976() As String
            Get
                Return ResourceManager.GetString("_0976", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0977() As String
            Get
                Return ResourceManager.GetString("_0977", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0978() As String
            Get
                Return ResourceManager.GetString("_0978", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0979() As String
            Get
                Return ResourceManager.GetString("_0979", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0980() As String
            Get
                Return ResourceManager.GetString("_0980", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0981() As String
            Get
                Return ResourceManager.GetString("_0981", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0982() As String
            Get
                Return ResourceManager.GetString("_0982", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0983() As String
            Get
                Return ResourceManager.GetString("_0983", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0984() As String
            Get
                Return ResourceManager.GetString("_0984", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0985() As String
            Get
                Return ResourceManager.GetString("_0985", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0986() As String
            Get
                Return ResourceManager.GetString("_0986", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0987() As String
            Get
                Return ResourceManager.GetString("_0987", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0988() As String
            Get
                Return ResourceManager.GetString("_0988", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0989() As String
            Get
                Return ResourceManager.GetString("_0989", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0990() As String
            Get
                Return ResourceManager.GetString("_0990", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0991() As String
            Get
                Return ResourceManager.GetString("_0991", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0992() As String
            Get
                Return ResourceManager.GetString("_0992", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0993() As String
            Get
                Return ResourceManager.GetString("_0993", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0994() As String
            Get
                Return ResourceManager.GetString("_0994", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0995() As String
            Get
                Return ResourceManager.GetString("_0995", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0996() As String
            Get
                Return ResourceManager.GetString("_0996", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0997() As String
            Get
                Return ResourceManager.GetString("_0997", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0998() As String
            Get
                Return ResourceManager.GetString("_0998", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _0999() As String
            Get
                Return ResourceManager.GetString("_0999", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1000() As String
            Get
                Return ResourceManager.GetString("_1000", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1001() As String
            Get
                Return ResourceManager.GetString("_1001", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1002() As String
            Get
                Return ResourceManager.GetString("_1002", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1003() As String
            Get
                Return ResourceManager.GetString("_1003", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1004() As String
            Get
                Return ResourceManager.GetString("_1004", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1005() As String
            Get
                Return ResourceManager.GetString("_1005", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1006() As String
            Get
                Return ResourceManager.GetString("_1006", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1007() As String
            Get
                Return ResourceManager.GetString("_1007", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1008() As String
            Get
                Return ResourceManager.GetString("_1008", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1009() As String
            Get
                Return ResourceManager.GetString("_1009", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1010() As String
            Get
                Return ResourceManager.GetString("_1010", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1011() As String
            Get
                Return ResourceManager.GetString("_1011", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1012() As String
            Get
                Return ResourceManager.GetString("_1012", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1013() As String
            Get
                Return ResourceManager.GetString("_1013", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1014() As String
            Get
                Return ResourceManager.GetString("_1014", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1015() As String
            Get
                Return ResourceManager.GetString("_1015", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1016() As String
            Get
                Return ResourceManager.GetString("_1016", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1017() As String
            Get
                Return ResourceManager.GetString("_1017", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1018() As String
            Get
                Return ResourceManager.GetString("_1018", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1019() As String
            Get
                Return ResourceManager.GetString("_1019", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1020() As String
            Get
                Return ResourceManager.GetString("_1020", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1021() As String
            Get
                Return ResourceManager.GetString("_1021", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1022() As String
            Get
                Return ResourceManager.GetString("_1022", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1023() As String
            Get
                Return ResourceManager.GetString("_1023", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1024() As String
            Get
                Return ResourceManager.GetString("_1024", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1025() As String
            Get
                Return ResourceManager.GetString("_1025", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1026() As String
            Get
                Return ResourceManager.GetString("_1026", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1027() As String
            Get
                Return ResourceManager.GetString("_1027", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1028() As String
            Get
                Return ResourceManager.GetString("_1028", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1029() As String
            Get
                Return ResourceManager.GetString("_1029", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1030() As String
            Get
                Return ResourceManager.GetString("_1030", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1031() As String
            Get
                Return ResourceManager.GetString("_1031", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1032() As String
            Get
                Return ResourceManager.GetString("_1032", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033() As String
            Get
                Return ResourceManager.GetString("_1033", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_00_License() As String
            Get
                Return ResourceManager.GetString("_1033_EN_00_License", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_01_requirements() As String
            Get
                Return ResourceManager.GetString("_1033_EN_01_requirements", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_02_Getting_started() As String
            Get
                Return ResourceManager.GetString("_1033_EN_02_Getting_started", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_03_Editor() As String
            Get
                Return ResourceManager.GetString("_1033_EN_03_Editor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_04_Contacts() As String
            Get
                Return ResourceManager.GetString("_1033_EN_04_Contacts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_05_Agenda() As String
            Get
                Return ResourceManager.GetString("_1033_EN_05_Agenda", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_06_Media_Player() As String
            Get
                Return ResourceManager.GetString("_1033_EN_06_Media_Player", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_07_Email() As String
            Get
                Return ResourceManager.GetString("_1033_EN_07_Email", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_08_Internet() As String
            Get
                Return ResourceManager.GetString("_1033_EN_08_Internet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_09_Games() As String
            Get
                Return ResourceManager.GetString("_1033_EN_09_Games", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_10_Obveza() As String
            Get
                Return ResourceManager.GetString("_1033_EN_10_Obveza", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_11_Utilities() As String
            Get
                Return ResourceManager.GetString("_1033_EN_11_Utilities", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_12_Settings() As String
            Get
                Return ResourceManager.GetString("_1033_EN_12_Settings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_13_Contacts() As String
            Get
                Return ResourceManager.GetString("_1033_EN_13_Contacts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_14_Exit() As String
            Get
                Return ResourceManager.GetString("_1033_EN_14_Exit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_15_History() As String
            Get
                Return ResourceManager.GetString("_1033_EN_15_History", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_16_Privacy_email() As String
            Get
                Return ResourceManager.GetString("_1033_EN_16_Privacy_email", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_16_Privacy_generic_service() As String
            Get
                Return ResourceManager.GetString("_1033_EN_16_Privacy_generic_service", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_17_File_manager() As String
            Get
                Return ResourceManager.GetString("_1033_EN_17_File_manager", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_18_Skype() As String
            Get
                Return ResourceManager.GetString("_1033_EN_18_Skype", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_19_PrivacyFeltre() As String
            Get
                Return ResourceManager.GetString("_1033_EN_19_PrivacyFeltre", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_20_Daisybook_reader() As String
            Get
                Return ResourceManager.GetString("_1033_EN_20_Daisybook_reader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_21_WinLucy_s_discussion_list() As String
            Get
                Return ResourceManager.GetString("_1033_EN_21_WinLucy_s_discussion_list", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_22_Briscola() As String
            Get
                Return ResourceManager.GetString("_1033_EN_22_Briscola", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_23_CILP_Feltre() As String
            Get
                Return ResourceManager.GetString("_1033_EN_23_CILP_Feltre", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_24_Libro_Parlato_UIC() As String
            Get
                Return ResourceManager.GetString("_1033_EN_24_Libro_Parlato_UIC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_25_Telebook_Cavazza() As String
            Get
                Return ResourceManager.GetString("_1033_EN_25_Telebook_Cavazza", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_26_NewsLetter_WinLucy() As String
            Get
                Return ResourceManager.GetString("_1033_EN_26_NewsLetter_WinLucy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1033_EN_27_Text_books() As String
            Get
                Return ResourceManager.GetString("_1033_EN_27_Text_books", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034() As String
            Get
                Return ResourceManager.GetString("_1034", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_00_Licencia() As String
            Get
                Return ResourceManager.GetString("_1034_ES_00_Licencia", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_01_Requisitos() As String
            Get
                Return ResourceManager.GetString("_1034_ES_01_Requisitos", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_02_Introduccion() As String
            Get
                Return ResourceManager.GetString("_1034_ES_02_Introduccion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_03_Editor() As String
            Get
                Return ResourceManager.GetString("_1034_ES_03_Editor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_04_Libreta() As String
            Get
                Return ResourceManager.GetString("_1034_ES_04_Libreta", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_05_Agenda() As String
            Get
                Return ResourceManager.GetString("_1034_ES_05_Agenda", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_06_Media_Player() As String
            Get
                Return ResourceManager.GetString("_1034_ES_06_Media_Player", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_07_Correo_electronico() As String
            Get
                Return ResourceManager.GetString("_1034_ES_07_Correo_electronico", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_08_Internet() As String
            Get
                Return ResourceManager.GetString("_1034_ES_08_Internet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_09_Juegos() As String
            Get
                Return ResourceManager.GetString("_1034_ES_09_Juegos", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_10_Obveza() As String
            Get
                Return ResourceManager.GetString("_1034_ES_10_Obveza", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_11_Funciones_de_servicio() As String
            Get
                Return ResourceManager.GetString("_1034_ES_11_Funciones_de_servicio", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_12_Configuraciones() As String
            Get
                Return ResourceManager.GetString("_1034_ES_12_Configuraciones", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_13_Contactos() As String
            Get
                Return ResourceManager.GetString("_1034_ES_13_Contactos", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_14_Salir_de_WinLucy() As String
            Get
                Return ResourceManager.GetString("_1034_ES_14_Salir_de_WinLucy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_15_Cronologia_actualizaciones() As String
            Get
                Return ResourceManager.GetString("_1034_ES_15_Cronologia_actualizaciones", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_16_Privacidad() As String
            Get
                Return ResourceManager.GetString("_1034_ES_16_Privacidad", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_16_Privacidad2() As String
            Get
                Return ResourceManager.GetString("_1034_ES_16_Privacidad2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_17_Gestion_de_ficheros() As String
            Get
                Return ResourceManager.GetString("_1034_ES_17_Gestion_de_ficheros", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_18_Skype() As String
            Get
                Return ResourceManager.GetString("_1034_ES_18_Skype", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_19_PrivacyFeltre() As String
            Get
                Return ResourceManager.GetString("_1034_ES_19_PrivacyFeltre", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_20_Lector_de_AudioLibros() As String
            Get
                Return ResourceManager.GetString("_1034_ES_20_Lector_de_AudioLibros", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_21_Lista_discussione_su_WinLucy() As String
            Get
                Return ResourceManager.GetString("_1034_ES_21_Lista_discussione_su_WinLucy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_22_Brisca() As String
            Get
                Return ResourceManager.GetString("_1034_ES_22_Brisca", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_23_CILP_Feltre() As String
            Get
                Return ResourceManager.GetString("_1034_ES_23_CILP_Feltre", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_24_Libro_Parlato_UIC() As String
            Get
                Return ResourceManager.GetString("_1034_ES_24_Libro_Parlato_UIC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_25_Telebook_Cavazza() As String
            Get
                Return ResourceManager.GetString("_1034_ES_25_Telebook_Cavazza", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_26_NewsLetter_WinLucy() As String
            Get
                Return ResourceManager.GetString("_1034_ES_26_NewsLetter_WinLucy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1034_ES_27_Text_books() As String
            Get
                Return ResourceManager.GetString("_1034_ES_27_Text_books", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1035() As String
            Get
                Return ResourceManager.GetString("_1035", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036() As String
            Get
                Return ResourceManager.GetString("_1036", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_00_Licence() As String
            Get
                Return ResourceManager.GetString("_1036_FR_00_Licence", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_01_Conditions_dutilisation() As String
            Get
                Return ResourceManager.GetString("_1036_FR_01_Conditions_dutilisation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_02_Introduction() As String
            Get
                Return ResourceManager.GetString("_1036_FR_02_Introduction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_03_Editeur() As String
            Get
                Return ResourceManager.GetString("_1036_FR_03_Editeur", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1036_FR_04_Rubrique() As String
            Get
                Return ResourceManager.GetString("_1036_FR_04_Rubrique", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
