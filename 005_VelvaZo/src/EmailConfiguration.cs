namespace VelvaZo
{
    /// <summary>
    /// A struct, so each SendMail call receives its own copy of these settings.
    /// </summary>
    public struct EmailConfiguration
    {
        public string SmtpHost;
        public string SmtpUser;
        public int SmtpPort;
        public string SmtpPassword;
        public string SmtpSubject;
        public string SmtpSender;
        public string Recipients;
        public string Message;
        public string URL;
        public string IPAddress;
    }
}
