namespace SytaZo.File.Question
{
    /// <summary>
    /// Properties of a question file.
    /// </summary>
    public class QuestionFileProperties
    {
        /// <summary>
        /// What is done with a question file's e-mail: shown, saved or sent.
        /// </summary>
        public enum Action { None, SaveEmail, SendEmail, Save, Show, Send }
    }
}
