using System;

namespace SyraVik.Workshop.Annotations
{
	/// <summary>
	/// Attribute with no members or logic; applying it changes no run-time behaviour of the marked
	/// parameter by itself.
	/// </summary>
	[AttributeUsage(AttributeTargets.Parameter)]
	public sealed class InstantHandleAttribute : Attribute
	{
		public InstantHandleAttribute()
		{
		}
	}
    /// <summary>
    /// AttributeUsage limits this to methods, so placing it on any other target is a compile error.
    /// </summary>
    [AttributeUsage(AttributeTargets.Method)]
    public sealed class PureAttribute : Attribute
    {
        public PureAttribute()
        {
        }
    }
    [AttributeUsage(AttributeTargets.Method)]
    public sealed class SourceTemplateAttribute : Attribute
    {
        public SourceTemplateAttribute()
        {
        }
    }
}
namespace SyraVik.Workshop.Annotations
{
	/// <summary>
	/// ASP.NET MVC attribute. If applied to a parameter, indicates that the parameter is used to select appropriate master page.
	/// </summary>
	[AttributeUsage(AttributeTargets.Parameter)]
	public sealed class AspMvcMasterAttribute : Attribute
	{
		public AspMvcMasterAttribute()
		{
		}
	}
	/// <summary>
	/// Parameter-only, like most attributes here; the ones that also allow methods or properties
	/// say so in their AttributeUsage.
	/// </summary>
	[AttributeUsage(AttributeTargets.Parameter)]
	public sealed class AspMvcModelTypeAttribute : Attribute
	{
		public AspMvcModelTypeAttribute()
		{
		}
	}
	[AttributeUsage(AttributeTargets.Method | AttributeTargets.Parameter)]
	public sealed class AspMvcPartialViewAttribute : Attribute
	{
		public AspMvcPartialViewAttribute()
		{
		}
	}
	/// <summary>
	/// ASP.NET MVC attribute. When applied to a method of the MVC controller, marks the whole controller, 
	/// one class or multiple classes - it suppress warnings about using of undefined, unhandled or unused views.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class | AttributeTargets.Method)]
	public sealed class AspMvcSuppressViewErrorAttribute : Attribute
	{
		public AspMvcSuppressViewErrorAttribute()
		{
		}
	}
	/// <summary>
	/// ASP.NET MVC attribute. Indicates that parameter is an MVC display template: `@Html.DisplayFor(m => m.User, "UserDisplay")` won’t produce unresolved view warning. 
	/// ASP.NET will lookup for display templates in ~/Views/[ControllerName]/DisplayTemplates/, ~/Views/Shared/DisplayTemplates/, 
	/// and ~/DisplayTemplates all with .cshtml extensions.
	/// </summary>
	[AttributeUsage(AttributeTargets.Parameter)]
	public sealed class AspMvcDisplayTemplateAttribute : Attribute
	{
		public AspMvcDisplayTemplateAttribute()
		{
		}
	}
	/// <summary>
	/// ASP.NET MVC attribute. Indicates that parameter is an MVC editor template: `@Html.EditorFor(m => m.User, "UserEditor")` won’t produce unresolved view warning. 
	/// ASP.NET will lookup for display templates in ~/Views/[ControllerName]/EditorTemplates/, ~/Views/Shared/EditorTemplates/, 
	/// and ~/EditorTemplates all with .cshtml extensions.
	/// </summary>
	[AttributeUsage(AttributeTargets.Parameter)]
	public sealed class AspMvcEditorTemplateAttribute : Attribute
	{
		public AspMvcEditorTemplateAttribute()
		{
		}
	}
	/// <summary>
	/// ASP.NET MVC attribute. Indicates that parameter is an MVC template. 
	/// Use this attribute for custom wrappers similar to <c>System.ComponentModel.DataAnnotations.UIHintAttribute(System.String)</c>.
	/// </summary>
	[AttributeUsage(AttributeTargets.Parameter)]
	public sealed class AspMvcTemplateAttribute : Attribute
	{
		public AspMvcTemplateAttribute()
		{
		}
	}
	/// <summary>
	/// ASP.NET MVC attribute. If applied to a parameter, indicates that the parameter is an MVC view. Use this attribute for custom wrappers similar to `System.Web.Mvc.Controller.View(string)`.
	/// </summary>
	[AttributeUsage(AttributeTargets.Method | AttributeTargets.Parameter)]
	public sealed class AspMvcViewAttribute : Attribute
	{
		public AspMvcViewAttribute()
		{
		}
	}
	[AttributeUsage(AttributeTargets.Parameter)]
	public sealed class AspMvcViewComponentAttribute : Attribute
	{
		public AspMvcViewComponentAttribute()
		{
		}
	}
	/// <summary>
	/// ASP.NET MVC attribute. If applied to a parameter, indicates that the parameter is an MVC view component view. If applied to a method, the MVC view component view name is default.
	/// </summary>
	[AttributeUsage(AttributeTargets.Method | AttributeTargets.Parameter)]
	public sealed class AspMvcViewComponentViewAttribute : Attribute
	{
		public AspMvcViewComponentViewAttribute()
		{
		}
	}
	/// <summary>
	/// Unlike most attributes in this file, this one may go on properties as well as parameters.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property | AttributeTargets.Parameter)]
	public sealed class AspMvcActionSelectorAttribute : Attribute
	{
		public AspMvcActionSelectorAttribute()
		{
		}
	}
	/// <summary>
	/// ASP.NET MVC attribute. Indicates that a parameter is a named Razor section. Use this attribute for custom wrappers similar to `System.Web.WebPages.WebPageBase.RenderSection(string)`.
	/// </summary>
	[AttributeUsage(AttributeTargets.Method | AttributeTargets.Parameter)]
	public sealed class RazorSectionAttribute : Attribute
	{
		public RazorSectionAttribute()
		{
		}
	}
}
namespace SyraVik.Workshop.Annotations
{
	/// <summary>
	/// May be applied to constructors, methods and properties, but not to fields or parameters.
	/// </summary>
	[AttributeUsage(AttributeTargets.Constructor | AttributeTargets.Method | AttributeTargets.Property)]
	public sealed class CollectionAccessAttribute : Attribute
	{
		/// <summary>
		/// The access type is a required positional argument, so the attribute cannot be applied
		/// without one.
		/// </summary>
		public CollectionAccessAttribute(CollectionAccessType collectionAccessType)
		{
			CollectionAccessType = collectionAccessType;
		}
		/// <summary>
		/// The private setter means the value is fixed by the constructor and cannot be changed by
		/// code that reads the attribute.
		/// </summary>
		public CollectionAccessType CollectionAccessType { get; private set; }
	}
}
namespace SyraVik.Workshop.Annotations
{
	[AttributeUsage(AttributeTargets.Method)]
	public sealed class AssertionMethodAttribute : Attribute
	{
		public AssertionMethodAttribute()
		{
		}
	}
	/// <summary>
	/// Indicates the condition parameter of the assertion method. The method itself should be
	/// marked by [<see cref="AssertionMethodAttribute"/>] attribute. The mandatory argument of
	/// the attribute is the assertion type.
	/// </summary>
	[AttributeUsage(AttributeTargets.Parameter)]
	public sealed class AssertionConditionAttribute : Attribute
	{
		/// <summary>
		/// Same pattern as CollectionAccessAttribute: the condition type is required and is
		/// read-only once the attribute is applied.
		/// </summary>
		public AssertionConditionAttribute(AssertionConditionType conditionType)
		{
			ConditionType = conditionType;
		}
		public AssertionConditionType ConditionType { get; private set; }
	}
	/// <summary>
	/// Deprecated.
	/// </summary>
	[Obsolete("Use [ContractAnnotation('=> halt')] instead")]
	[AttributeUsage(AttributeTargets.Method)]
	public sealed class TerminatesProgramAttribute : Attribute
	{
		/// <summary>
		/// Because the class is marked Obsolete, every use of it makes the compiler emit a warning
		/// that carries the replacement text.
		/// </summary>
		public TerminatesProgramAttribute()
		{
		}
	}
	[AttributeUsage(AttributeTargets.Method)]
	public sealed class LinqTunnelAttribute : Attribute
	{
		public LinqTunnelAttribute()
		{
		}
	}
	[AttributeUsage(AttributeTargets.Parameter)]
	public sealed class NoEnumerationAttribute : Attribute
	{
		public NoEnumerationAttribute()
		{
		}
	}
	[AttributeUsage(AttributeTargets.Parameter)]
	public sealed class RegexPatternAttribute : Attribute
	{
		public RegexPatternAttribute()
		{
		}
	}
	/// <summary>
	/// Restricted to classes, while its companion below is restricted to properties.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class)]
	public sealed class XamlItemsControlAttribute : Attribute
	{
		public XamlItemsControlAttribute() { }
	}
	[AttributeUsage(AttributeTargets.Property)]
	public sealed class XamlItemBindingOfItemsControlAttribute : Attribute
	{
		public XamlItemBindingOfItemsControlAttribute() { }
	}
}
namespace SyraVik.Workshop.Annotations
{
	[AttributeUsage(AttributeTargets.Method | AttributeTargets.Property)]
	public sealed class AspDataFieldAttribute : Attribute
	{
		public AspDataFieldAttribute() { }
	}
	[AttributeUsage(AttributeTargets.Method | AttributeTargets.Property)]
	public sealed class AspDataFieldsAttribute : Attribute
	{
		public AspDataFieldsAttribute() { }
	}
	[AttributeUsage(AttributeTargets.Property)]
	public sealed class AspMethodPropertyAttribute : Attribute
	{
		public AspMethodPropertyAttribute() { }
	}
	/// <summary>
	/// ASP.NET attribute. When applied to a property of string type, indicates that this property contains type name for generic parameter.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property)]
	public sealed class AspTypePropertyAttribute : Attribute
	{
		/// <summary>
		/// The bool is a required positional argument, so the attribute cannot be applied without
		/// stating it.
		/// </summary>
		public AspTypePropertyAttribute(bool createConstructorReferences)
		{
			CreateConstructorReferences = createConstructorReferences;
		}
		/// <summary>
		/// Generate reference to constructor
		/// </summary>
		public bool CreateConstructorReferences { get; private set; }
	}
}
namespace SyraVik.Workshop.Annotations
{
	/// <summary>
	/// The Razor and ASP.NET marker attributes in this file carry no state, so one usage means the
	/// same as any other.
	/// </summary>
	[AttributeUsage(AttributeTargets.Method)]
	public sealed class RazorHelperCommonAttribute : Attribute
	{
		public RazorHelperCommonAttribute()
		{
		}
	}
	[AttributeUsage(AttributeTargets.Property)]
	public sealed class RazorLayoutAttribute : Attribute
	{
		public RazorLayoutAttribute()
		{
		}
	}
	[AttributeUsage(AttributeTargets.Method)]
	public sealed class RazorWriteLiteralMethodAttribute : Attribute
	{
		public RazorWriteLiteralMethodAttribute()
		{
		}
	}
	[AttributeUsage(AttributeTargets.Method)]
	public sealed class RazorWriteMethodAttribute : Attribute
	{
		public RazorWriteMethodAttribute()
		{
		}
	}
	/// <summary>
	/// Razor attribute. Used to mark parameters of <see cref="RazorWriteMethodAttribute"/> and <see cref="RazorWriteLiteralMethodAttribute"/>
	/// methods to differentiate content placeholder and other parameter.
	/// </summary>
	[AttributeUsage(AttributeTargets.Parameter)]
	public sealed class RazorWriteMethodParameterAttribute : Attribute
	{
		public RazorWriteMethodParameterAttribute()
		{
		}
	}
}
