using System;
using System.Web.Security;
using System.Web;
using System.Web.Configuration;
using System.Security.Principal;

namespace ESRI.ArcGIS.ADF.Manager
{
    /// <summary>
    /// Membership provider that uses Windows security.
    /// </summary>
    public class WindowsAuthenticationMembershipProvider : MembershipProvider
    {

        /// <summary>
        /// The name of the application using the custom membership provider.
        /// </summary>
        /// <returns>The name of the application using the custom membership provider.</returns>
        /// <exception cref="NotSupportedException">Always thrown.</exception>
        public override string ApplicationName
        {
            get
            {
                throw new NotSupportedException();
            }
            set
            {
                throw new NotSupportedException();
            }
        }

        /// <summary>
        /// Changes the password for the membership user. Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        /// <param name="username"></param>
        /// <param name="oldPassword"></param>
        /// <param name="newPassword"></param>
        /// <returns></returns>
        /// <exception cref="NotSupportedException">Always thrown.</exception>
        public override bool ChangePassword(string username, string oldPassword, string newPassword)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Changes the password question and answer for the membership user. Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        /// <param name="username"></param>
        /// <param name="password"></param>
        /// <param name="newPasswordQuestion"></param>
        /// <param name="newPasswordAnswer"></param>
        /// <returns></returns>
        /// <exception cref="NotSupportedException">Always thrown.</exception>
        public override bool ChangePasswordQuestionAndAnswer(string username, string password, string newPasswordQuestion, string newPasswordAnswer)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Adds a new membership user to the data source. Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        /// <param name="username"></param>
        /// <param name="password"></param>
        /// <returns></returns>
        /// <exception cref="NotSupportedException">Always thrown.</exception>
        public override MembershipUser CreateUser(string username, string password, string email, string passwordQuestion, string passwordAnswer, bool isApproved, object providerUserKey, out MembershipCreateStatus status)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Deletes a user from the data source. Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        /// <param name="username"></param>
        /// <param name="deleteAllRelatedData"></param>
        /// <returns></returns>
        /// <exception cref="NotSupportedException">Always thrown.</exception>
        public override bool DeleteUser(string username, bool deleteAllRelatedData)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Whether or not the provider is configured to allow password resets. Always returns false.
        /// </summary>
        public override bool EnablePasswordReset
        {
            get { return false; }
        }

        /// <summary>
        /// Whether or not the provider is configured to supply password retrieval. Always returns false. 
        /// </summary>
        public override bool EnablePasswordRetrieval
        {
            get { return false; }
        }

        /// <summary>
        /// Gets a collection of membership users where the e-mail address contains the specified e-mail address to match. 
        /// Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        /// <param name="emailToMatch"></param>
        /// <param name="pageIndex"></param>
        /// <param name="pageSize"></param>
        /// <param name="totalRecords"></param>
        /// <returns></returns>
        /// <exception cref="NotSupportedException">Always thrown.</exception>
        public override MembershipUserCollection FindUsersByEmail(string emailToMatch, int pageIndex, int pageSize, out int totalRecords)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Gets a collection of membership users where the user name contains the specified user name to match. 
        /// Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        /// <param name="usernameToMatch"></param>
        /// <param name="pageIndex"></param>
        /// <param name="pageSize"></param>
        /// <param name="totalRecords"></param>
        /// <returns></returns>
        /// <exception cref="NotSupportedException">Always thrown.</exception>
        public override MembershipUserCollection FindUsersByName(string usernameToMatch, int pageIndex, int pageSize, out int totalRecords)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Gets a collection of all the users in the data source. 
        /// Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        /// <param name="pageIndex"></param>
        /// <param name="pageSize"></param>
        /// <param name="totalRecords"></param>
        /// <returns></returns>
        /// <exception cref="NotSupportedException">Always thrown.</exception>
        public override MembershipUserCollection GetAllUsers(int pageIndex, int pageSize, out int totalRecords)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Gets the number of users currently accessing the application. 
        /// Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        /// <returns></returns>
        /// <exception cref="NotSupportedException">Always thrown.</exception>
        public override int GetNumberOfUsersOnline()
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Gets the password for the specified user name from the data source. 
        /// Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        /// <param name="username"></param>
        /// <param name="answer"></param>
        /// <returns></returns>
        /// <exception cref="NotSupportedException">Always thrown.</exception>
        public override string GetPassword(string username, string answer)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Gets information from the data source for a user.
        /// </summary>
        /// <param name="username"></param>
        /// <param name="userIsOnline"></param>
        /// <returns></returns>
        public override MembershipUser GetUser(string username, bool userIsOnline)
        {
            return MembershipUserDataStore.GetMembershipUser(username);
        }

        /// <summary>
        /// Gets user information from the data source based on the unique identifier for the membership user. 
        /// Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        /// <param name="providerUserKey"></param>
        /// <param name="userIsOnline"></param>
        /// <returns></returns>
        public override MembershipUser GetUser(object providerUserKey, bool userIsOnline)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Gets the user name associated with the specified e-mail address.
        /// Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        /// <param name="email"></param>
        /// <returns></returns>
        public override string GetUserNameByEmail(string email)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// The number of invalid password or password-answer attempts allowed before the membership user is locked out.
        /// Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        public override int MaxInvalidPasswordAttempts
        {
            get { throw new NotSupportedException(); }
        }

        /// <summary>
        /// The minimum number of nonalphanumeric characters that must be present in a password
        /// Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        /// <exception cref="NotSupportedException">Always thrown.</exception>
        public override int MinRequiredNonAlphanumericCharacters
        {
            get { throw new NotSupportedException(); }
        }

        /// <summary>
        /// The minimum length required for a password.
        /// Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        public override int MinRequiredPasswordLength
        {
            get { throw new NotSupportedException(); }
        }

        /// <summary>
        /// The numbers of minites in wich a max number of invalid password of password-answer
        /// attempts are permitted before the membership user is locked out.
        /// Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        public override int PasswordAttemptWindow
        {
            get { throw new NotSupportedException(); }
        }

        /// <summary>
        /// A flag indicating when passwords are stored in the data source.
        /// Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        /// <exception cref="NotSupportedException">Always thrown.</exception>
        public override MembershipPasswordFormat PasswordFormat
        {
            get { throw new NotSupportedException(); }
        }

        /// <summary>
        /// The regular expression used to evaluate a password.
        /// Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        public override string PasswordStrengthRegularExpression
        {
            get { throw new NotSupportedException(); }
        }

        /// <summary>
        /// A flag indicating whether password questions and answers are required for password reset and retrieval.
        /// Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        /// <exception cref="NotSupportedException">Always thrown.</exception>
        public override bool RequiresQuestionAndAnswer
        {
            get { throw new NotSupportedException(); }
        }

        /// <summary>
        /// A flag indicating wether the e-mail address for a membership user must be unique
        /// Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        /// <exception cref="NotSupportedException">Always thrown.</exception>
        public override bool RequiresUniqueEmail
        {
            get { throw new NotSupportedException(); }
        }

        /// <summary>
        /// Resets a user's password to a new, automatically generated password.
        /// Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        /// <param name="username"></param>
        /// <param name="answer"></param>
        /// <returns></returns>
        public override string ResetPassword(string username, string answer)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Unlocks the specified user.
        /// Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        /// <param name="userName"></param>
        /// <returns></returns>
        public override bool UnlockUser(string userName)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Updates information about a user in the data source.
        /// Always throws a <see cref="NotSupportedException"/>.
        /// </summary>
        /// <param name="user"></param>
        public override void UpdateUser(MembershipUser user)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Verifies that the specified user name and password exist in the data source.
        /// </summary>
        /// <param name="userName"></param>
        /// <param name="password"></param>
        /// <returns></returns>
        public override bool ValidateUser(string userName, string password)
        {
            if (string.IsNullOrEmpty(userName)) return false;


            IntPtr hTokenHandle = IntPtr.Zero;
            bool success;

            string domain = string.Empty;
            string user = userName;

            int ixSlash = userName.IndexOf('\\');
            if (ixSlash > -1)
            {
                domain = userName.Substring(0, ixSlash);
                user = userName.Substring(ixSlash + 1);
            }

            //Validates the user and stores the domain user+identity in a token
            hTokenHandle = WindowsTokenProvider.GetWindowsTokenForUser(user, domain, password, out success);
            
            //if the user is successfully validated, create a membership object for the user and store it in the cache
            if (success)
            {
                Identity identity = new Identity(user, password, domain);
                MembershipUser authenticatedMember = new MembershipUser(this.Name, userName, identity, null, null, null, true, false, DateTime.MinValue, DateTime.Now, DateTime.Now, DateTime.MinValue, DateTime.MinValue);
                lock (this)
                {
                    MembershipUserDataStore.AddMembershipUser(userName, authenticatedMember);
                }
            }

            //Releases the token
            WindowsTokenProvider.ReleaseWindowsToken(hTokenHandle);
            return success;
        }


        /// <summary>
        /// Gets validation information for the authenticated user as an Identity object
        /// </summary>
        /// <returns></returns>
        public static Identity GetIdentity()
        {
            string identityString = GetIdentityString();
            if (string.IsNullOrEmpty(identityString)) return null;
            return Identity.FromString(identityString);
        }

        /// <summary>
        /// Gets validation information for the authenticated user as a string.
        /// </summary>
        /// <returns></returns>
        public static string GetIdentityString()
        {
            MembershipUser currentUser = Membership.GetUser();
            if (currentUser != null) return currentUser.ProviderUserKey.ToString();
            return null;
        }
    }
}
