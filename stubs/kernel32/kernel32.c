/*
 * Stand-in for Kernel32.dll's CreateThread, which ThreadManagement (through RDMfunctions) calls
 * to run its RDM tick and comms loops. Built as libkernel32.so by build/Fixture/Fixture.csproj
 * (gcc); the exe's .config maps Kernel32.dll to it, since Mono would otherwise resolve Kernel32
 * to itself. It runs the passed routine on a new detached thread and returns a handle (0 when
 * the thread cannot be made), writing the thread id through lpThreadId.
 */
#include <pthread.h>
#include <stdint.h>
#include <stdlib.h>

typedef uint32_t (*start_routine)(void *);

typedef struct {
    start_routine start;
    void *parameter;
} thread_start;

static uint32_t next_id;

static void *run(void *p)
{
    thread_start s = *(thread_start *)p;
    free(p);
    s.start(s.parameter);
    return NULL;
}

uint32_t CreateThread(void *attributes, uint32_t stack_size, start_routine start, void *parameter,
                      uint32_t flags, uint32_t *thread_id)
{
    pthread_t thread;
    pthread_attr_t attr;
    uint32_t id = __sync_add_and_fetch(&next_id, 1);
    thread_start *s = malloc(sizeof *s);
    if (!s) return 0;
    s->start = start;
    s->parameter = parameter;
    pthread_attr_init(&attr);
    pthread_attr_setdetachstate(&attr, PTHREAD_CREATE_DETACHED);
    if (stack_size) pthread_attr_setstacksize(&attr, stack_size);
    if (pthread_create(&thread, &attr, run, s)) {
        free(s);
        id = 0;
    }
    pthread_attr_destroy(&attr);
    if (thread_id) *thread_id = id;
    return id;
}
