/*
 * An email message: a list of recipient strings, a subject and a body.
 */
using System.Collections.Generic;

namespace WelleVex.ApiInternal.Email
{
    public class EmailMessageModel
    {
        public List<string> Recipients { get; set; }
        public string MessageBody { get; set; }
        public string Subject { get; set; }
    }
}
