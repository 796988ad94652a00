/* Test host: makes the program (the Access exe) the entry assembly, as when it runs by itself, so that
   AssemblyUtility finds its verifiers, workers and resources; then runs the xunit console in the same domain. */
#include <mono/jit/jit.h>
#include <mono/metadata/assembly.h>
#include <mono/metadata/class.h>
#include <mono/metadata/object.h>
#include <mono/metadata/mono-config.h>
#include <stdio.h>
int main(int argc, char **argv) {
    /* argv: host <program.exe> <namespace> <class> <static method> <runner.exe> [runner args...] */
    if (argc < 6) { fprintf(stderr, "usage: %s program.exe ns class method runner.exe [args]\n", argv[0]); return 2; }
    mono_config_parse(NULL);
    MonoDomain *domain = mono_jit_init_version("testhost", "v4.0.30319");
    MonoAssembly *program = mono_domain_assembly_open(domain, argv[1]);
    MonoClass *klass = program ? mono_class_from_name(mono_assembly_get_image(program), argv[2], argv[3]) : NULL;
    MonoMethod *method = klass ? mono_class_get_method_from_name(klass, argv[4], 0) : NULL;
    if (!method) { fprintf(stderr, "testhost: %s %s.%s.%s not found\n", argv[1], argv[2], argv[3], argv[4]); return 2; }
    /* run_main records the method's assembly as the domain's entry assembly */
    mono_runtime_run_main(method, 1, argv + 1, NULL);
    MonoAssembly *runner = mono_domain_assembly_open(domain, argv[5]);
    MonoMethod *entry = mono_get_method(mono_assembly_get_image(runner), mono_image_get_entry_point(mono_assembly_get_image(runner)), NULL);
    MonoArray *args = mono_array_new(domain, mono_get_string_class(), argc - 6);
    for (int i = 6; i < argc; i++) mono_array_setref(args, i - 6, mono_string_new(domain, argv[i]));
    void *params[1] = { args };
    MonoObject *exc = NULL;
    MonoObject *ret = mono_runtime_invoke(entry, NULL, params, &exc);
    int rc = exc ? 1 : *(int *)mono_object_unbox(ret);
    mono_jit_cleanup(domain);
    return rc;
}
