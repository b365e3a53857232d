' The texts in the forms' resources are English: the language the culture selection offers besides any translation.
<Assembly: System.Resources.NeutralResourcesLanguage("en")>
