/*
 * Downloads the notices text at a fixed address as one string, through ShortClient and its
 * one-minute timeout.
 */
namespace TalteVan
{
    public static class AvvisiClient
    {

        static string AVVISI_ALL_URL = "http://addon-server.example/avvisi_all.txt";

        static public string downloadAvvisiAll()
        {
            ShortClient wb = new ShortClient();
            return wb.DownloadString(AVVISI_ALL_URL);
        }






    }
}
