/*
 * User account data: the UserProfile entity stored in the StoreUserProfile table, plus the models
 * for logging in, changing a password and editing a profile. An edited profile becomes an entity
 * through the UserProfile constructor, which copies the contact and identity fields and takes the
 * key, name and partner from the caller.
 */
using DrateVan.Infrastructure.Validators;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Web;

namespace DrateVan.Models
{
    [Table("StoreUserProfile")]
    public class UserProfile
    {
        /// <summary>
        /// Starts non-empty and the setter ignores null or empty values, so Password is never empty
        /// and its [Required] check always passes.
        /// </summary>
        string _password = "___";

        public UserProfile()
        {

        }

        /// <summary>
        /// Only profile fields are copied. The edited model's password fields are not, so Password
        /// keeps its initial value, and PartnerName and IsDeleted stay at their defaults.
        /// </summary>
        public UserProfile(EditProfileModel edited, int id, string name, int partnerId)
        {
            Address = edited.Address;
            Bulstat = edited.Bulstat;
            City = edited.City;
            Company = edited.Company;
            Country = edited.Country;
            Email = edited.Email;
            FirstName = edited.FirstName;
            LastName = edited.LastName;
            MOL = edited.MOL;
            PersonalNumber = edited.PersonalNumber;
            Phone = edited.Phone;
            PostCode = edited.PostCode;
            SecondName = edited.SecondName;
            UserType = edited.UserType;
            VatNumber = edited.VatNumber;
            UserId = id;
            UserName = name;
            PartnerID = partnerId;
        }

        /// <summary>
        /// Generated by the database on insert; the constructor below sets it from the caller's id.
        /// </summary>
        [Key]
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int UserId { get; set; }

        [Required]
        public string UserName { get; set; }

        /// <summary>
        /// Not mapped, so it is never read from or written to the table.
        /// </summary>
        [Required]
        [DataType(DataType.Password)]
        [NotMapped]
        public string Password 
        {
            get { return _password; }
            set 
            {
                if (!string.IsNullOrEmpty(value))
                {
                    _password = value; 
                }
            } 
        }

        [Required]
        public byte UserType { get; set; }

        [NotMapped]
        public string UserTypeName
        {
            get
            {
                // UserType values outside the enum's Company and Person cases get the company
                // text, as Company itself does.
                switch ((UserTypes)UserType)
                {
                    case UserTypes.Company:
                        return Resources.Dictionary.strUserTypeCompany;
                    case UserTypes.Person:
                        return Resources.Dictionary.strUserTypePerson;
                    default:
                        return Resources.Dictionary.strUserTypeCompany;
                }
            }
        }

        [MaxLength(255)]
        public string Company { get; set; }

        [Required]
        public string Address { get; set; }

        [MaxLength(100)]
        [Required]
        public string Phone { get; set; }

        /// <summary>
        /// The Email attribute checks the format; an empty value passes it but is stopped by
        /// [Required].
        /// </summary>
        [MaxLength(255)]
        [Required]
        [Email(ErrorMessageResourceName = "strAlertInvalidEmail", ErrorMessageResourceType = typeof(Resources.Dictionary))]
        public string Email { get; set; }

        [MaxLength(255)]
        public string VatNumber { get; set; }

        [MaxLength(255)]
        public string Bulstat { get; set; }

        [MaxLength(255)]
        public string MOL { get; set; }

        [MaxLength(255)]
        public string PersonalNumber { get; set; }

        [MaxLength(255)]
        public string FirstName { get; set; }

        [MaxLength(255)]
        public string SecondName { get; set; }

        [MaxLength(255)]
        public string LastName { get; set; }

        public int PartnerID { get; set; }

        [NotMapped]
        public string PartnerName { get; set; }

        /// <summary>
        /// Nullable, so rows may hold null as well as true or false.
        /// </summary>
        public bool? IsDeleted { get; set; }

        [MaxLength(255)]
        public string Country { get; set; }

        [MaxLength(255)]
        public string PostCode { get; set; }

        [MaxLength(255)]
        public string City { get; set; }

    }

    public class LoginModel
    {
        /// <summary>
        /// "*" is shown as the whole error text when the field is empty.
        /// </summary>
        [Required(ErrorMessage = "*")]
        public string UserName { get; set; }

        [Required(ErrorMessage = "*")]
        [DataType(DataType.Password)]
        public string Password { get; set; }

        public bool RememberMe { get; set; }

        public string DefaultCredetials { get; set; }
    }

    public class ChangePasswordModel
    {
        public string UserName { get; set; }

        [Required]
        [DataType(DataType.Password)]
        public string OldPassword { get; set; }

        [DataType(DataType.Password)]
        [Required]
        public string NewPassword { get; set; }

        public int UserID { get; set; }
    }

    public class EditProfileModel
    {
        /// <summary>
        /// Unlike UserProfile, no field here carries validation attributes.
        /// </summary>
        public string OldPassword { get; set; }

        public string NewPassword { get; set; }

        public string RepeatPassword { get; set; }

        //This part is for client view model
        public string Email { get; set; }

        public string Company { get; set; }

        public string Address { get; set; }

        public string PostCode { get; set; }

        public string Country { get; set; }

        public string City { get; set; }

        public string Phone { get; set; }

        public string VatNumber { get; set; }

        public string Bulstat { get; set; }

        public string MOL { get; set; }

        public string PersonalNumber { get; set; }

        public string FirstName { get; set; }

        public string SecondName { get; set; }

        public string LastName { get; set; }

        /// <summary>
        /// Copied as is into UserProfile.UserType; UserTypeName shows the company text for any
        /// value other than the person type.
        /// </summary>
        public byte UserType { get; set; }
    }
}
