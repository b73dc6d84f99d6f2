/*
 * Describes one safety user by Id, password and role. It also holds two static tables shared by
 * every instance: the permissions each role grants and each role's Japanese display name. The
 * instance methods only look up these tables, and only DisplayRoleName reads the user's own role.
 */
using SampleProject.Model.Managers;
using SampleProject.Types.Enums;
using System;
using System.Collections.Generic;
using System.IO;

namespace SampleProject.Model.SafetySettings
{
	public class UserInfo
	{
		public string UserId { get; set; } // ユーザID
		public string UserPassword { get; set; } // ユーザパスワード
		/// <summary>
		/// A user with no role set is a Worker, the role whose permission flags are all false.
		/// </summary>
		public SafetyRole UserRole { get; set; } = SafetyRole.Worker;

        /// <summary>
        /// Each role maps to the same seven attributes, in the same order, each with an allow flag.
        /// For example, SafetyAdmin has every flag true except UserSettings, while Developer has
        /// every flag true except AmpManagement.
        /// </summary>
        private static readonly IReadOnlyDictionary<SafetyRole, List<Tuple<SafetyAttribute, bool>>> UserPermissionDictionary = new Dictionary<SafetyRole, List<Tuple<SafetyAttribute , bool>>>()
		{
			{
				SafetyRole.SystemAdmin,
                new List<Tuple<SafetyAttribute, bool>>()
				{
					Tuple.Create(SafetyAttribute.Login, true),
					Tuple.Create(SafetyAttribute.UserSettings, true),
					Tuple.Create(SafetyAttribute.SafetyScreenView, false),
					Tuple.Create(SafetyAttribute.SafetyParameterView, false),
					Tuple.Create(SafetyAttribute.SafetyParameterEdit, false),
					Tuple.Create(SafetyAttribute.LogInfoView, false),
					Tuple.Create(SafetyAttribute.AmpManagement, false)
				}
			},
			{
				SafetyRole.SafetyAdmin,
				new List<Tuple<SafetyAttribute, bool>>()
				{
					Tuple.Create(SafetyAttribute.Login, true),
					Tuple.Create(SafetyAttribute.UserSettings, false),
					Tuple.Create(SafetyAttribute.SafetyScreenView, true),
					Tuple.Create(SafetyAttribute.SafetyParameterView, true),
					Tuple.Create(SafetyAttribute.SafetyParameterEdit, true),
					Tuple.Create(SafetyAttribute.LogInfoView, true),
					Tuple.Create(SafetyAttribute.AmpManagement, true)
				}
			},
			{
				SafetyRole.FieldOperator,
				new List<Tuple<SafetyAttribute, bool>>()
				{
					Tuple.Create(SafetyAttribute.Login, true),
					Tuple.Create(SafetyAttribute.UserSettings, false),
					Tuple.Create(SafetyAttribute.SafetyScreenView, true),
					Tuple.Create(SafetyAttribute.SafetyParameterView, true),
					Tuple.Create(SafetyAttribute.SafetyParameterEdit, false),
					Tuple.Create(SafetyAttribute.LogInfoView, true),
					Tuple.Create(SafetyAttribute.AmpManagement, false)
				}
			},
			{
				SafetyRole.Auditor,
				new List<Tuple<SafetyAttribute, bool>>()
				{
					Tuple.Create(SafetyAttribute.Login, true),
					Tuple.Create(SafetyAttribute.UserSettings, false),
					Tuple.Create(SafetyAttribute.SafetyScreenView, false),
					Tuple.Create(SafetyAttribute.SafetyParameterView, false),
					Tuple.Create(SafetyAttribute.SafetyParameterEdit, false),
					Tuple.Create(SafetyAttribute.LogInfoView, true),
					Tuple.Create(SafetyAttribute.AmpManagement, false)
				}
			},
			{
				SafetyRole.Worker,
				new List<Tuple<SafetyAttribute, bool>>()
				{
					Tuple.Create(SafetyAttribute.Login, false),
					Tuple.Create(SafetyAttribute.UserSettings, false),
					Tuple.Create(SafetyAttribute.SafetyScreenView, false),
					Tuple.Create(SafetyAttribute.SafetyParameterView, false),
					Tuple.Create(SafetyAttribute.SafetyParameterEdit, false),
					Tuple.Create(SafetyAttribute.LogInfoView, false),
					Tuple.Create(SafetyAttribute.AmpManagement, false)
				}
			},
            {
				SafetyRole.Developer,
				new List<Tuple<SafetyAttribute, bool>>()
				{
					Tuple.Create(SafetyAttribute.Login, true),
					Tuple.Create(SafetyAttribute.UserSettings, true),
					Tuple.Create(SafetyAttribute.SafetyScreenView, true),
					Tuple.Create(SafetyAttribute.SafetyParameterView, true),
					Tuple.Create(SafetyAttribute.SafetyParameterEdit, true),
					Tuple.Create(SafetyAttribute.LogInfoView, true),
					Tuple.Create(SafetyAttribute.AmpManagement, false)
				}
			}
		};

		/// <summary>
		/// Every role with a permission entry also has a display name here.
		/// </summary>
		private static readonly IReadOnlyDictionary<SafetyRole, string> SafetyRoleDictionary = new Dictionary<SafetyRole, string>()
		{
            { SafetyRole.SystemAdmin, "システム管理者" },
            { SafetyRole.SafetyAdmin, "安全管理者" },
			{ SafetyRole.FieldOperator, "現場作業者" },
			{ SafetyRole.Auditor, "監査担当者" },
			{ SafetyRole.Worker, "その他作業者" },
            { SafetyRole.Developer, "開発者（テスト用）" },
        };

        /// <summary>
        /// Collects the display names in the dictionary's enumeration order, whatever this user's
        /// role is.
        /// </summary>
        public List<string> GetSafetyRoleNameList()
        {
			var roleList = new List<string>();

			foreach (var item in SafetyRoleDictionary)
			{
				roleList.Add(item.Value);
			}

			return roleList;
		}

        /// <summary>
        /// Empty when UserRole is a value the name table lacks, such as an arbitrary integer cast
        /// to the enum.
        /// </summary>
        public string DisplayRoleName
        {
            get
            {
				return this.GetSafetyRoleName(this.UserRole);
            }
        }
		
		public string GetSafetyRoleName (SafetyRole role)
		{
			if (SafetyRoleDictionary.TryGetValue(role, out var roleName))
			{
				return roleName;
			}
			return string.Empty;
		}
		
		/// <summary>
		/// Returns the list held by the static table itself, so a caller that changes it changes
		/// the permissions seen by every user.
		/// </summary>
		public List<Tuple<SafetyAttribute, bool>> GetUserPermissionList (SafetyRole role)
		{
			if (UserPermissionDictionary.TryGetValue(role, out var permissionList))
			{
				return permissionList;
			}
			// A role missing from the table gives null rather than an empty list, so callers must
			// check before iterating.
			return null;
		}
	}
}
