// Stand-in for the renewal web service (TamdidServiceReference), a licence server that is not
// to be had here. Like any stand-in for a licence server, it always refuses: TamdidNextDate
// answers VTmdidR 0, and GetSerial answers no codes.
namespace TamdidServiceReference
{
    public class Select_Genereator_TamdidWeb_ServiceNextData_Result
    {
        public string VTmdid { get; set; }
        public int? VTmdidR { get; set; }
    }

    public class Select_Genereator_TamdidWeb_Service_Result
    {
        public string Ramz1 { get; set; }
        public string Ramz2 { get; set; }
        public string Ramz3 { get; set; }
        public string Error { get; set; }
        public int kod { get; set; }
    }

    public class Tamdid
    {
        public Select_Genereator_TamdidWeb_ServiceNextData_Result TamdidNextDate(string userName, string password, string systemCode, string date)
        {
            return new Select_Genereator_TamdidWeb_ServiceNextData_Result { VTmdid = "", VTmdidR = 0 };
        }

        public Select_Genereator_TamdidWeb_Service_Result GetSerial(string userName, string password, string systemCode, string date, string nextDate, int serial1, int serial2, int serial3, int nextDateCode)
        {
            return new Select_Genereator_TamdidWeb_Service_Result { Ramz1 = "", Ramz2 = "", Ramz3 = "", Error = "refused", kod = 0 };
        }
    }
}
