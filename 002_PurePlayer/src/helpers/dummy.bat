#!/bin/sh
# Does nothing: what the converters run when a file only needed copying.
