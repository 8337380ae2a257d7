/*
 * Declares flag enums and marker attributes that annotate code elements. The attributes hold no
 * data apart from ParameterName.
 */
using System;

namespace SyraVik.Workshop.Annotations
{
	public enum AssertionConditionType
	{
		IS_TRUE = 0,
		IS_FALSE = 1,
		IS_NULL = 2,
		IS_NOT_NULL = 3
	}

	/// <summary>
	/// UpdatedContent (6) includes the ModifyExistingContent bit (2) plus 4.
	/// </summary>
	[Flags]
	public enum CollectionAccessType
	{
		None = 0,
		Read = 1,
		ModifyExistingContent = 2,
		UpdatedContent = 6
	}

	[Flags]
	public enum ImplicitUseKindFlags
	{
		/// <summary>
		/// Default (7) combines Access, Assign and InstantiatedWithFixedConstructorSignature (1 | 2
		/// | 4). It leaves out InstantiatedNoFixedConstructorSignature (8).
		/// </summary>
		Default = 7,
		Access = 1,
		Assign = 2,
		InstantiatedWithFixedConstructorSignature = 4,
		InstantiatedNoFixedConstructorSignature = 8
	}

	[Flags]
	public enum ImplicitUseTargetFlags
	{
		/// <summary>
		/// Default and Itself share the value 1, and WithMembers (3) is Itself | Members.
		/// </summary>
		Default = 1,
		Itself = 1,
		Members = 2,
		WithMembers = 3
	}

	[AttributeUsage(AttributeTargets.Method | AttributeTargets.Parameter | AttributeTargets.Property | AttributeTargets.Field | AttributeTargets.Delegate | AttributeTargets.Event | AttributeTargets.Class | AttributeTargets.Interface | AttributeTargets.GenericParameter)]
	public sealed class NotNullAttribute : Attribute
	{
	}

	[AttributeUsage(AttributeTargets.Method | AttributeTargets.Parameter | AttributeTargets.Property | AttributeTargets.Field | AttributeTargets.Delegate | AttributeTargets.Event | AttributeTargets.Class | AttributeTargets.Interface | AttributeTargets.GenericParameter)]
	public sealed class CanBeNullAttribute : Attribute
	{
	}

	[AttributeUsage(AttributeTargets.Method)]
	public sealed class NotifyPropertyChangedInvocatorAttribute : Attribute
	{
		public NotifyPropertyChangedInvocatorAttribute()
		{
		}

		public NotifyPropertyChangedInvocatorAttribute(string parameterName)
		{
			ParameterName = parameterName;
		}

		/// <summary>
		/// ParameterName stays null when the parameterless constructor is used.
		/// </summary>
		public string ParameterName { get; private set; }
	}
}
