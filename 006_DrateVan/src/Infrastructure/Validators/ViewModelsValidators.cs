/*
 * Four validation attributes that each check a string against a regular expression. Each static
 * constructor registers the built-in regex adapter for its type, so client-side validation is
 * produced as for a plain RegularExpressionAttribute. Three of them replace the error text with a
 * resource string, and the password attribute builds its pattern from length limits read from app
 * settings.
 */
using System;
using System.Configuration;
using System.Web.Mvc;
using System.ComponentModel.DataAnnotations;

namespace DrateVan.Infrastructure.Validators
{
    public class EmailAttribute : RegularExpressionAttribute
    {
        static EmailAttribute()
        {
            DataAnnotationsModelValidatorProvider.RegisterAdapter(typeof(EmailAttribute), typeof(RegularExpressionAttributeAdapter));
        }

        /// <summary>
        /// The base attribute requires the pattern to match the whole value, so no anchors are
        /// needed here; a null or empty value passes and is left to [Required].
        /// </summary>
        public EmailAttribute() : base(@"\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*")
        { }
    }

    public class KeywordsValidatorAttribute : RegularExpressionAttribute
    {
        static KeywordsValidatorAttribute()
        {
            DataAnnotationsModelValidatorProvider.RegisterAdapter(typeof(KeywordsValidatorAttribute), typeof(RegularExpressionAttributeAdapter));
        }

        /// <summary>
        /// Accepts Latin and Cyrillic letters, digits, hyphens, commas and spaces, one character or
        /// more, e.g. "red, blue-2".
        /// </summary>
        public KeywordsValidatorAttribute() : base(@"^[a-zA-Zа-яА-Я0-9\-\, ]{1,}$")
        { }

        public override string FormatErrorMessage(string name)
        {
            return Resources.Dictionary.strAlertKeywordsAreInvalid;
        }
    }

    public class PasswordAttribute : RegularExpressionAttribute
    {
        private static int minPasswordLength;
        private static int maxPasswordLength;

        public static int MinPasswordLength
        {
            get { return minPasswordLength; }
        }

        public static int MaxPasswordLength
        {
            get { return maxPasswordLength; }
        }

        static PasswordAttribute()
        {
            DataAnnotationsModelValidatorProvider.RegisterAdapter(typeof(PasswordAttribute), typeof(RegularExpressionAttributeAdapter));
            // Convert.ToInt16 gives 0 for an absent key and throws for non-numeric text or values
            // above 32767, which surfaces as a TypeInitializationException on first use of the
            // attribute.
            minPasswordLength = Convert.ToInt16(ConfigurationManager.AppSettings["MinPasswordLenght"]);
            maxPasswordLength = Convert.ToInt16(ConfigurationManager.AppSettings["MaxPasswordLenght"]);
        }

        /// <summary>
        /// The static constructor has run before this, so with limits 6 and 20 the pattern is
        /// "^.{6,20}$".
        /// </summary>
        public PasswordAttribute() : base(@"^.{" + MinPasswordLength + "," + MaxPasswordLength + "}$")
        { }

        public override string FormatErrorMessage(string name)
        {
            return string.Format(Resources.Dictionary.strAlertAccountPasswordRequirements, MinPasswordLength, MaxPasswordLength);
        }

    }

    public class SEOLinkValidatorAttribute : RegularExpressionAttribute
    {
        static SEOLinkValidatorAttribute()
        {
            DataAnnotationsModelValidatorProvider.RegisterAdapter(typeof(SEOLinkValidatorAttribute), typeof(RegularExpressionAttributeAdapter));
        }

        public SEOLinkValidatorAttribute() : base(@"^[a-zA-Zа-яА-Я0-9\-]{1,}$")
        { }

        public override string FormatErrorMessage(string name)
        {
            return Resources.Dictionary.strAlertSEOLinkIsInvalid;
        }

    }
}
