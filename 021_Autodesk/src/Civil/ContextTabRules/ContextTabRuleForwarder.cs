/*
 * Exposes static boolean rule checks that forward, through reflection, to same-named public static
 * methods on a helper type loaded at runtime from the AeccWindows assembly. The static constructor
 * loads that assembly and resolves the helper type once, but skips both when the CPROFILE system
 * variable equals "AutoCAD", which leaves the type null. Each public check looks up its target
 * MethodInfo on first use, caches it in its own static field, and then invokes it with its
 * arguments packed into an object array. When the helper type or the named method cannot be found,
 * the check returns false instead of throwing, so callers see a missing helper as a rule that did
 * not pass.
 */
using System;
using System.Reflection;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Windows.Data;

namespace Autodesk.Civil.ContextTabRules
{
    public class ContextTabRuleForwarder
    {
        /// <summary>
        /// Set only by the static constructor, and left null when the profile check skips loading.
        /// </summary>
        static Assembly assemblyAeccWindows;
        /// <summary>
        /// Resolved from assemblyAeccWindows by its full type name. Every public check tests this
        /// first and returns false while it is null, which is always the case under the "AutoCAD"
        /// profile.
        /// </summary>
        static Type typeContextRuleHelpers;
        /// <summary>
        /// Each check has its own cache field, filled on that check's first call with the helper
        /// method of the same name. A miss still writes null here, so the lookup is repeated on
        /// every later call until it succeeds.
        /// </summary>
        static MethodInfo methodBelongsToMoreThanOneIX;
        static MethodInfo methodBelongsToOnlyOneIX;
        static MethodInfo methodContainsOnlyLabels;
        static MethodInfo methodContainsOnlyProfileProjectionEnts;
        static MethodInfo methodContainsOnlyReferenceEnts;
        static MethodInfo methodContainsOnlySectionProjectionEnts;
        static MethodInfo methodContainsOnlyWithDerivedClass;
        static MethodInfo methodContainsOnlyWithDerivedClassMgd;
        static MethodInfo methodContainsOnlyWithoutDerivedClassMgd;
        static MethodInfo methodContainsSubassembliesOfSameAssembly;
        static MethodInfo methodHasActiveDocument;
        static MethodInfo methodHasMoreThanOneTypes;
        static MethodInfo methodHasParentAssembly;
        static MethodInfo methodIsC3DPointCloud;
        static MethodInfo methodIsCenterLineAlignment;
        static MethodInfo methodIsCorridorSectionEditorCommandActive;
        static MethodInfo methodIsCurbReturnAlignment;
        static MethodInfo methodIsDriveCommandActive;
        static MethodInfo methodIsFromPolyline;
        static MethodInfo methodIsInSameNetwork;
        static MethodInfo methodIsInSameVFG;
        static MethodInfo methodIsInSameView;
        static MethodInfo methodIsMHLinthisMHV;
        static MethodInfo methodIsMiscAlignment;
        static MethodInfo methodIsOffsetAlignment;
        static MethodInfo methodIsSameSectionType;
        static MethodInfo methodIsSectionInTheView;
        static MethodInfo methodIsSLinSLG;
        static MethodInfo methodIsSurveyPoint;
        static MethodInfo methodIsTabVisible;

        /// <summary>
        /// Runs once, before the first use of any member. If Assembly.Load throws, the runtime
        /// raises a TypeInitializationException on this use and on every later use of the class.
        /// </summary>
        static ContextTabRuleForwarder()
        {
            // Under the profile named "AutoCAD" nothing is loaded, so every check below returns
            // false without touching the helper assembly.
            if (!isRunAsQuadatorProfile())
            {
                // Want to defer load of AeccWindows, so use Assembly.Load
                // rather than referencing the assembly directly.
                assemblyAeccWindows = Assembly.Load("AeccWindows");

                // Assembly.GetType(string) returns null when the name is absent, which leaves the
                // helper type unset and disables every check.
                if (!(assemblyAeccWindows == null))
                    typeContextRuleHelpers = assemblyAeccWindows.GetType(
                        "Autodesk.Civil.Windows.ContextRuleHelpers");
            }
        }

        /// <summary>
        /// Shows the pattern every check follows: on the first call, resolve the target and cache
        /// it; return false if the helper type or method is missing; otherwise invoke it as a
        /// static method and unbox the result as bool.
        /// </summary>
        public static bool HasActiveDocument()
        {
            if (methodHasActiveDocument == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                // GetMethod(string) sees only public members. It throws AmbiguousMatchException if
                // the helper type declares more than one overload with this name.
                methodHasActiveDocument = typeContextRuleHelpers.GetMethod(
                    "HasActiveDocument");

                // A missing method gives false rather than an error, so a helper that lacks this
                // name silently turns the rule off.
                if (methodHasActiveDocument == null)
                    return false;
            }

            // The null target marks a static call, and the null argument array fits a
            // parameterless helper. An exception thrown inside the helper comes out wrapped in
            // TargetInvocationException.
            return (bool)methodHasActiveDocument.Invoke(null, null);
        }

        /// <summary>
        /// Before the call, the base type names are turned into Type objects, so the helper
        /// receives the selection and a Type[] as its two arguments.
        /// </summary>
        public static bool ContainsOnlyWithDerivedClass(Selection selection,
            params string[] baseTypes)
        {
            if (methodContainsOnlyWithDerivedClass == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodContainsOnlyWithDerivedClass = typeContextRuleHelpers.GetMethod(
                    "ContainsOnlyWithDerivedClass");

                if (methodContainsOnlyWithDerivedClass == null)
                    return false;
            }

            // Both values go into one object[] in the helper's parameter order: the selection
            // first, then the resolved types. For example, the names ("X", "Y") become a Type[2]
            // with one slot per name, and any slot whose name did not resolve is null.
            object[] paramList = new object[] { selection,
                getTypesFromStrings(baseTypes) };

            return (bool)methodContainsOnlyWithDerivedClass.Invoke(null,
                paramList);
        }

        /// <summary>
        /// Takes the same arguments as ContainsOnlyWithDerivedClass, but forwards to a separately
        /// cached helper named ContainsOnlyWithDerivedClassMgd.
        /// </summary>
        public static bool ContainsOnlyWithDerivedClassMgd(Selection selection,
            params string[] baseTypes)
        {
            if (methodContainsOnlyWithDerivedClassMgd == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodContainsOnlyWithDerivedClassMgd = typeContextRuleHelpers.GetMethod(
                    "ContainsOnlyWithDerivedClassMgd");

                if (methodContainsOnlyWithDerivedClassMgd == null)
                    return false;
            }

            object[] paramList = new object[] { selection,
                getTypesFromStrings(baseTypes) };

            return (bool)methodContainsOnlyWithDerivedClassMgd.Invoke(null,
                paramList);
        }

        /// <summary>
        /// The types argument is converted the same way as baseTypes in the two methods above; only
        /// the helper that gets invoked differs.
        /// </summary>
        public static bool ContainsOnlyWithoutDerivedClassMgd(Selection selection,
            params string[] types)
        {
            if (methodContainsOnlyWithoutDerivedClassMgd == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodContainsOnlyWithoutDerivedClassMgd = typeContextRuleHelpers.GetMethod(
                    "ContainsOnlyWithoutDerivedClassMgd");

                if (methodContainsOnlyWithoutDerivedClassMgd == null)
                    return false;
            }

            object[] paramList = new object[] { selection, 
                getTypesFromStrings(types) };

            return (bool)methodContainsOnlyWithoutDerivedClassMgd.Invoke(null,
                paramList);
        }

        /// <summary>
        /// Passes the tab identifier string unchanged as the helper's only argument.
        /// </summary>
        public static bool IsTabVisible(string strTabId)
        {
            if (methodIsTabVisible == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodIsTabVisible = typeContextRuleHelpers.GetMethod(
                    "IsTabVisible");

                if (methodIsTabVisible == null)
                    return false;
            }

            object[] paramList = new object[] { strTabId };

            return (bool)methodIsTabVisible.Invoke(null, paramList);
        }

        /// <summary>
        /// Takes no input. Because Invoke is given a null argument array, the helper must take no
        /// parameters.
        /// </summary>
        public static bool IsCorridorSectionEditorCommandActive()
        {
            if (methodIsCorridorSectionEditorCommandActive == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodIsCorridorSectionEditorCommandActive = typeContextRuleHelpers.GetMethod(
                    "IsCorridorSectionEditorCommandActive");

                if (methodIsCorridorSectionEditorCommandActive == null)
                    return false;
            }

            return (bool)methodIsCorridorSectionEditorCommandActive.Invoke(null,
                null);
        }

        /// <summary>
        /// Like IsCorridorSectionEditorCommandActive, the answer comes from state the helper reads
        /// itself, so no arguments are passed.
        /// </summary>
        public static bool IsDriveCommandActive()
        {
            if (methodIsDriveCommandActive == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodIsDriveCommandActive = typeContextRuleHelpers.GetMethod(
                    "IsDriveCommandActive");

                if (methodIsDriveCommandActive == null)
                    return false;
            }

            return (bool)methodIsDriveCommandActive.Invoke(null, null);
        }

        /// <summary>
        /// Checks that pass only the selection build a one-element argument array, and the helper's
        /// single parameter must accept a Selection.
        /// </summary>
        public static bool ContainsOnlyReferenceEnts(Selection selection)
        {
            if (methodContainsOnlyReferenceEnts == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodContainsOnlyReferenceEnts = typeContextRuleHelpers.GetMethod(
                    "ContainsOnlyReferenceEnts");

                if (methodContainsOnlyReferenceEnts == null)
                    return false;
            }

            object[] paramList = new object[] { selection };

            return (bool)methodContainsOnlyReferenceEnts.Invoke(null,
                paramList);
        }

        /// <summary>
        /// IsCenterLineAlignment, IsOffsetAlignment, IsCurbReturnAlignment and IsMiscAlignment
        /// share this one-argument form, and each caches its own MethodInfo, so one can resolve
        /// while another stays missing.
        /// </summary>
        public static bool IsCenterLineAlignment(Selection selection)
        {
            if (methodIsCenterLineAlignment == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodIsCenterLineAlignment = typeContextRuleHelpers.GetMethod(
                    "IsCenterLineAlignment");

                if (methodIsCenterLineAlignment == null)
                    return false;
            }

            object[] paramList = new object[] { selection };

            return (bool)methodIsCenterLineAlignment.Invoke(null,
                paramList);
        }

        public static bool IsOffsetAlignment(Selection selection)
        {
            if (methodIsOffsetAlignment == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodIsOffsetAlignment = typeContextRuleHelpers.GetMethod(
                    "IsOffsetAlignment");

                if (methodIsOffsetAlignment == null)
                    return false;
            }

            object[] paramList = new object[] { selection };

            return (bool)methodIsOffsetAlignment.Invoke(null,
                paramList);
        }

        public static bool IsCurbReturnAlignment(Selection selection)
        {
            if (methodIsCurbReturnAlignment == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodIsCurbReturnAlignment = typeContextRuleHelpers.GetMethod(
                    "IsCurbReturnAlignment");

                if (methodIsCurbReturnAlignment == null)
                    return false;
            }

            object[] paramList = new object[] { selection };

            return (bool)methodIsCurbReturnAlignment.Invoke(null,
                paramList);
        }

        public static bool IsMiscAlignment(Selection selection)
        {
            if (methodIsMiscAlignment == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodIsMiscAlignment = typeContextRuleHelpers.GetMethod(
                    "IsMiscAlignment");

                if (methodIsMiscAlignment == null)
                    return false;
            }

            object[] paramList = new object[] { selection };

            return (bool)methodIsMiscAlignment.Invoke(null,
                paramList);
        }

        /// <summary>
        /// Takes an untyped object and places it in the argument array as it is. The helper's
        /// parameter type decides what is accepted, and a mismatch makes Invoke throw
        /// ArgumentException.
        /// </summary>
        public static bool IsFromPolyline(object subassembly)
        {
            if (methodIsFromPolyline == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodIsFromPolyline = typeContextRuleHelpers.GetMethod(
                    "IsFromPolyline");

                if (methodIsFromPolyline == null)
                    return false;
            }

            object[] paramList = new object[] { subassembly };

            return (bool)methodIsFromPolyline.Invoke(null,
                paramList);
        }

        /// <summary>
        /// Forwards a single untyped argument, as IsFromPolyline does, but to HasParentAssembly.
        /// </summary>
        public static bool HasParentAssembly(object subassembly)
        {
            if (methodHasParentAssembly == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodHasParentAssembly = typeContextRuleHelpers.GetMethod(
                    "HasParentAssembly");

                if (methodHasParentAssembly == null)
                    return false;
            }

            object[] paramList = new object[] { subassembly };

            return (bool)methodHasParentAssembly.Invoke(null,
                paramList);
        }

        /// <summary>
        /// The bool flag is boxed and placed after the selection, which fits a two-parameter helper
        /// that takes the selection first.
        /// </summary>
        public static bool ContainsSubassembliesOfSameAssembly(Selection selection,
            bool mustSelectParentAssembly)
        {
            if (methodContainsSubassembliesOfSameAssembly == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodContainsSubassembliesOfSameAssembly = typeContextRuleHelpers.GetMethod(
                    "ContainsSubassembliesOfSameAssembly");

                if (methodContainsSubassembliesOfSameAssembly == null)
                    return false;
            }

            object[] paramList = new object[] { selection, 
                mustSelectParentAssembly };

            return (bool)methodContainsSubassembliesOfSameAssembly.Invoke(null,
                paramList);
        }

        /// <summary>
        /// Parameterless forward: the result depends only on what the helper inspects on its own.
        /// </summary>
        public static bool IsMHLinthisMHV()
        {
            if (methodIsMHLinthisMHV == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodIsMHLinthisMHV = typeContextRuleHelpers.GetMethod(
                    "IsMHLinthisMHV");

                if (methodIsMHLinthisMHV == null)
                    return false;
            }

            return (bool)methodIsMHLinthisMHV.Invoke(null, null);
        }

        /// <summary>
        /// Forwards the single Selection argument to the helper method named IsSLinSLG.
        /// </summary>
        public static bool IsSLinSLG(Selection selection)
        {
            if (methodIsSLinSLG == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodIsSLinSLG = typeContextRuleHelpers.GetMethod(
                    "IsSLinSLG");

                if (methodIsSLinSLG == null)
                    return false;
            }

            object[] paramList = new object[] { selection};

            return (bool)methodIsSLinSLG.Invoke(null, paramList);
        }

        /// <summary>
        /// Forwards the selection only; the helper decides what counts as a survey point.
        /// </summary>
        public static bool IsSurveyPoint(Selection selection)
        {
            if (methodIsSurveyPoint == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodIsSurveyPoint = typeContextRuleHelpers.GetMethod(
                    "IsSurveyPoint");

                if (methodIsSurveyPoint == null)
                    return false;
            }

            object[] paramList = new object[] { selection };

            return (bool)methodIsSurveyPoint.Invoke(null, paramList);
        }

        /// <summary>
        /// Forwards the selection alone; the comparison across its members happens inside the
        /// helper.
        /// </summary>
        public static bool IsSameSectionType(Selection selection)
        {
            if (methodIsSameSectionType == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodIsSameSectionType = typeContextRuleHelpers.GetMethod(
                    "IsSameSectionType");

                if (methodIsSameSectionType == null)
                    return false;
            }

            object[] paramList = new object[] { selection };

            return (bool)methodIsSameSectionType.Invoke(null,
                paramList);
        }

        /// <summary>
        /// Passes no arguments. Any view or section context must come from the helper's own state.
        /// </summary>
        public static bool IsSectionInTheView()
        {
            if (methodIsSectionInTheView == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodIsSectionInTheView = typeContextRuleHelpers.GetMethod(
                    "IsSectionInTheView");

                if (methodIsSectionInTheView == null)
                    return false;
            }

            return (bool)methodIsSectionInTheView.Invoke(null, null);
        }

        /// <summary>
        /// Forwards the selection as the only argument, and the boxed helper result is returned as
        /// it is.
        /// </summary>
        public static bool HasMoreThanOneTypes(Selection selection)
        {
            if (methodHasMoreThanOneTypes == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodHasMoreThanOneTypes = typeContextRuleHelpers.GetMethod(
                    "HasMoreThanOneTypes");

                if (methodHasMoreThanOneTypes == null)
                    return false;
            }

            object[] paramList = new object[] { selection };
            return (bool)methodHasMoreThanOneTypes.Invoke(null,
                paramList);
        }

        /// <summary>
        /// Unlike ContainsOnlyLabels and the other Contains checks that take a Selection, this one
        /// passes no arguments, so the helper must find what it inspects by itself.
        /// </summary>
        public static bool ContainsOnlyProfileProjectionEnts()
        {
            if (methodContainsOnlyProfileProjectionEnts == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodContainsOnlyProfileProjectionEnts = typeContextRuleHelpers.GetMethod(
                    "ContainsOnlyProfileProjectionEnts");

                if (methodContainsOnlyProfileProjectionEnts == null)
                    return false;
            }

            return (bool)methodContainsOnlyProfileProjectionEnts.Invoke(null,
                null);
        }

        /// <summary>
        /// Parameterless, like ContainsOnlyProfileProjectionEnts, and cached in its own field.
        /// </summary>
        public static bool ContainsOnlySectionProjectionEnts()
        {
            if (methodContainsOnlySectionProjectionEnts == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodContainsOnlySectionProjectionEnts = typeContextRuleHelpers.GetMethod(
                    "ContainsOnlySectionProjectionEnts");

                if (methodContainsOnlySectionProjectionEnts == null)
                    return false;
            }

            return(bool) methodContainsOnlySectionProjectionEnts.Invoke(null,
                null);
        }

        /// <summary>
        /// Forwards the selection to IsInSameVFG as the only argument.
        /// </summary>
        public static bool IsInSameVFG(Selection selection)
        {
            if (methodIsInSameVFG == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodIsInSameVFG = typeContextRuleHelpers.GetMethod(
                    "IsInSameVFG");

                if (methodIsInSameVFG == null)
                    return false;
            }

            object[] paramList = new object[] { selection };

            return (bool)methodIsInSameVFG.Invoke(null, paramList);
        }

        /// <summary>
        /// BelongsToOnlyOneIX and BelongsToMoreThanOneIX are resolved and cached separately, so one
        /// can reach its helper while the other returns false for a missing method. Nothing here
        /// makes their results complementary.
        /// </summary>
        public static bool BelongsToOnlyOneIX(object obj)
        {
            if (methodBelongsToOnlyOneIX == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodBelongsToOnlyOneIX = typeContextRuleHelpers.GetMethod(
                    "BelongsToOnlyOneIX");

                if (methodBelongsToOnlyOneIX == null)
                    return false;
            }

            object[] paramList = new object[] { obj };

            return (bool)methodBelongsToOnlyOneIX.Invoke(null, paramList);
        }

        public static bool BelongsToMoreThanOneIX(object obj)
        {
            if (methodBelongsToMoreThanOneIX == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodBelongsToMoreThanOneIX = typeContextRuleHelpers.GetMethod(
                    "BelongsToMoreThanOneIX");

                if (methodBelongsToMoreThanOneIX == null)
                    return false;
            }

            object[] paramList = new object[] { obj };

            return (bool)methodBelongsToMoreThanOneIX.Invoke(null,
                paramList);
        }

        /// <summary>
        /// Forwards the selection, and the helper checks whether its members share a network.
        /// </summary>
        public static bool IsInSameNetwork(Selection selection)
        {
            if (methodIsInSameNetwork == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodIsInSameNetwork = typeContextRuleHelpers.GetMethod(
                    "IsInSameNetwork");

                if (methodIsInSameNetwork == null)
                    return false;
            }

            object[] paramList = new object[] { selection };

            return (bool)methodIsInSameNetwork.Invoke(null, paramList);
        }

        /// <summary>
        /// Forwards the selection alone, in the same form as IsInSameNetwork.
        /// </summary>
        public static bool IsInSameView(Selection selection)
        {
            if (methodIsInSameView == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodIsInSameView = typeContextRuleHelpers.GetMethod(
                    "IsInSameView");

                if (methodIsInSameView == null)
                    return false;
            }

            object[] paramList = new object[] { selection };

            return (bool)methodIsInSameView.Invoke(null, paramList);
        }

        /// <summary>
        /// Forwards the selection. If the helper is missing, this returns false rather than
        /// reporting what the selection contains.
        /// </summary>
        public static bool ContainsOnlyLabels(Selection selection)
        {
            if (methodContainsOnlyLabels == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodContainsOnlyLabels = typeContextRuleHelpers.GetMethod(
                    "ContainsOnlyLabels");

                if (methodContainsOnlyLabels == null)
                    return false;
            }

            object[] paramList = new object[] { selection };

            return (bool)methodContainsOnlyLabels.Invoke(null, paramList);
        }

        /// <summary>
        /// Takes an untyped object, like the two IX checks, and forwards it unchanged.
        /// </summary>
        public static bool IsC3DPointCloud(object obj)
        {
            if (methodIsC3DPointCloud == null)
            {
                if (typeContextRuleHelpers == null)
                    return false;

                methodIsC3DPointCloud = typeContextRuleHelpers.GetMethod(
                    "IsC3DPointCloud");

                if (methodIsC3DPointCloud == null)
                    return false;
            }

            object[] paramList = new object[] { obj };

            return (bool)methodIsC3DPointCloud.Invoke(null, paramList);
        }

        #region Helper Methods
        /// <summary>
        /// Compares CPROFILE with "AutoCAD" using ordinal, case-sensitive string equality. Any
        /// other profile name, including one that differs only in case, lets the static constructor
        /// load the helper assembly.
        /// </summary>
        private static bool isRunAsQuadatorProfile()
        {
            string op = (string)Application.GetSystemVariable("CPROFILE");
            return (op == "AutoCAD");
        }

        /// <summary>
        /// Maps each name with Type.GetType(string), which returns null for an unknown name instead
        /// of throwing. Unless a name is assembly-qualified, that call searches only the calling
        /// assembly and the core library. The output keeps the input's length and order, and an
        /// empty array gives an empty Type[].
        /// </summary>
        private static Type[] getTypesFromStrings(string[] typeNames)
        {
            int length = typeNames.Length;
            Type[] retVal = new Type[length];

            for (int i = 0; i < length; i++)
            {
                retVal[i] = Type.GetType(typeNames[i]);
            }

            return retVal;
        }
        #endregion
    }
}
