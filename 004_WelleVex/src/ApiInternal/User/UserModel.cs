/*
 * Describes a user account. Roles is a string array that stays null until assigned, so readers
 * must allow for null as well as empty.
 */
using System;

namespace WelleVex.ApiInternal.User
{
    public class UserModel
    {
        public long Id { get; set; }

        public string UserName { get; set; }

        public string Email { get; set; }

        public string AccessCode { get; set; }

        public DateTime CreationDate { get; set; }

        public bool IsActivated { get; set; }

        public string[] Roles { get; set; }
    }
}
