using System.Configuration;
using System.Net.Mail;

namespace DataHelper
{
    /// <summary>
    /// Sends a plain-text e-mail through the SMTP server named by the appSettings SmtpHost and
    /// SmtpPort of DataHelper.dll.config (this project's App.config), from its SmtpFrom.
    /// </summary>
    public static class EmailHelper
    {
        public static void Email(string body, string subject, string to)
        {
            KeyValueConfigurationCollection settings = ConfigurationManager.OpenExeConfiguration(typeof(EmailHelper).Assembly.Location).AppSettings.Settings;

            using (SmtpClient client = new SmtpClient(settings["SmtpHost"].Value, int.Parse(settings["SmtpPort"].Value)))
            using (MailMessage message = new MailMessage(settings["SmtpFrom"].Value, to, subject, body))
            {
                client.Send(message);
            }
        }
    }
}
